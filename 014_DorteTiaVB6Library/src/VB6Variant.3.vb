' Implements VB6-style Variant addition, subtraction and multiplication for VB6Variant by
' switching on the left operand's VarType and re-dispatching to overloads that take primitive
' operands. Null on either side comes back unchanged, and Empty acts as zero, or as the identity
' for addition. Subtraction is mostly rewritten as addition of a negated operand (var + (-num)),
' or as -var + num when the variant is on the right, so it relies on the unary minus and the
' addition overloads. Object operands first go through TryCastToVB6Variant and otherwise fall back
' to string handling or CDbl6. Type combinations no branch accepts end at TypeMismatch.
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic
Imports DorteTia.VB6Library.Internal
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel

Partial Public Structure VB6Variant
  Implements IEnumerable, IConvertible

  ' Addition Operators . . . 
  Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
    ' Numeric variants are taken as a day count added to the date. Boolean goes through CShort, so
    ' True becomes -1 and moves the date back one day, while Integer 3 plus a date gives the date
    ' three days later.
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        Return CType(num, VB6Variant)
      Case VariantType.Short, VariantType.Boolean
        Return CType(num.AddDays(CShort(var.Value)), VB6Variant)
      Case VariantType.Byte
        Return CType(num.AddDays(CByte(var.Value)), VB6Variant)
      Case VariantType.Integer
        Return CType(num.AddDays(CInt(var.Value)), VB6Variant)
      Case VariantType.Long
        Return CType(num.AddDays(CLng(var.Value)), VB6Variant)
      Case VariantType.Single
        Return CType(num.AddDays(CSng(var.Value)), VB6Variant)
      Case VariantType.Double
        Return CType(num.AddDays(CDbl6(var.Value)), VB6Variant)
      Case VariantType.String
        ' The string is parsed with StrToDbl and passed to AddDays, so a fraction adds time of
        ' day: "1.5" adds one day and twelve hours.
        Return CType(num.AddDays(StrToDbl(var.Value)), VB6Variant)
      Case VariantType.Currency, VariantType.Decimal
        Return CType(num.AddDays(CDec(var.Value)), VB6Variant)
      Case VariantType.Date
        ' Date plus Date adds the day number that DateToDouble6 gives for num to the variant's
        ' date, and the result is a Date.
        Return CType(CDate(var.Value).AddDays(DateToDouble6(num)), VB6Variant)
    End Select
    ' Char, Object and any other VarType not listed above reach TypeMismatch.
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator +(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
    ' Date plus variant is handled by the variant plus Date operator with the operands swapped.
    Return var + num
  End Operator
  Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal str As String) As VB6Variant
    str = FixNullString(str)
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        Return CType(str, VB6Variant)
      Case VariantType.String, VariantType.Char
        ' String or Char plus string concatenates, with the variant's text first ("ab" + "c" gives
        ' "ab" followed by "c"), and does no numeric addition.
        Return CType(CStr(var.Value) & str, VB6Variant)
      Case VariantType.Date
        If IsNumeric6(str) Then
          ' The numeric string is converted with its fraction as the day count; a Date plus a
          ' non-numeric string falls through to the type mismatch.
          Return CType(CDate(var.Value).AddDays(CDbl(str)), VB6Variant)
        End If
      Case VariantType.Currency, VariantType.Decimal
        ' Currency and Decimal add in Decimal, with the string parsed by CDec6, and keep the left
        ' VarType, so Currency stays Currency.
        Return New VB6Variant(CDec(var.Value) + CDec6(str), var.VarType)
      Case Else
        ' Other variant types such as Integer or Boolean add a numeric string as Double: Integer 2
        ' + "3" gives Double 5. A non-numeric string falls through to TypeMismatch.
        If IsNumeric6(str) Then
          Return CType(CDbl(var.Value) + CDbl(str), VB6Variant)
        End If
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator +(ByVal str As String, ByVal var As VB6Variant) As VB6Variant
    str = FixNullString(str)
    ' String plus String or Char is handled here, so the left text stays first; passing it on to var + str
    ' would append it after the variant's text.
    If var.VarType = VariantType.String OrElse var.VarType = VariantType.Char Then
      Return CType(str & CStr(var.Value), VB6Variant)
    End If
    ' For every type other than String and Char the operands are swapped into the variant plus
    ' String operator.
    Return (var + str)
  End Operator
  ''It would cause an error if we add a Char (mixing this operator with the previous +(ByVal var As VB6Variant, ByVal str As String) causes an Ambiguous compiler Error) 
  ''I changed this in the String handling with this: Case VariantType.String, VariantType.Char
  Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal str As Char) As String
    ' The Char becomes a one-character string and the result is converted back to String, so
    ' Integer 2 + "3"c gives Double 5 and then the string "5".
    Return CStr(var + CStr(str))
  End Operator
  Public Overloads Shared Operator +(ByVal str As Char, ByVal var As VB6Variant) As String
    Return CStr(CStr(str) + var)
  End Operator
  Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    ' The right operand is checked first, so Empty + Null yields Null rather than taking the Empty
    ' branch.
    If var2.VarType = VariantType.Null Then Return var2
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        ' Empty is the additive identity here, so var2 is returned with its own type: Empty + "x"
        ' stays a String.
        Return var2
      Case VariantType.Short, VariantType.Boolean
        ' Each numeric case unwraps the left value to its primitive type and re-dispatches to the
        ' overload with that primitive on the left, so that overload chooses the result type.
        Return CShort(var.Value) + var2
      Case VariantType.Byte
        Return CByte(var.Value) + var2
      Case VariantType.Integer
        Return CInt(var.Value) + var2
      Case VariantType.Long
        Return CLng(var.Value) + var2
      Case VariantType.Single
        Return CSng(var.Value) + var2
      Case VariantType.Double
        Return CDbl(var.Value) + var2
      Case VariantType.Date
        ' This resolves to the DateTime plus variant operator, which swaps into the variant plus
        ' DateTime operator, so Date + Integer 1 gives the next day.
        Return CDate(var.Value) + var2
      Case VariantType.String
        ' This resolves to the String plus variant operator, which concatenates for String or Char
        ' and otherwise swaps into variant plus String.
        Return CStr(var.Value) + var2
      Case VariantType.Currency, VariantType.Decimal
        ' With Currency or Decimal on the left the sum is done in Decimal. Empty leaves var
        ' unchanged, the listed types are converted by CDec6 and keep the left VarType, and a
        ' Decimal on the right makes the result Decimal, so Currency + Decimal gives a Decimal.
        ' Char and other right-hand types fall to TypeMismatch.
        Select Case var2.VarType
          Case VariantType.Empty
            Return var
          Case VariantType.Short, VariantType.Integer, VariantType.Long, VariantType.Single, VariantType.Double,
              VariantType.Currency, VariantType.String, VariantType.Byte, VariantType.Boolean, VariantType.Date
            Return New VB6Variant(CDec(var.Value) + CDec6(var2.Value), var.VarType)
          Case VariantType.Decimal
            Return New VB6Variant(CDec(var.Value) + CDec(var2.Value), VariantType.Decimal)
        End Select
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Object) As VB6Variant
    Dim ObjValue As New VB6Variant    ' TryCast is returning system.object - convert to VB6Variant
    ' When num can be turned into a VB6Variant, the full variant plus variant rules apply.
    If TryCastToVB6Variant(num, ObjValue) Then
      Return var + ObjValue
    End If
    ' A String variant joins num as text, so "a" plus an unconvertible object never goes through
    ' numeric conversion.
    If var.VarType = VariantType.String Then
      Return CType(var & num, VB6Variant) ' use the concatenate operator &
    End If
    ' In every other case num is forced to Double with CDbl6 and added through the variant plus
    ' Double overload.
    Return var + CDbl6(num)
  End Operator
  Public Overloads Shared Operator +(ByVal num As Object, ByVal var As VB6Variant) As VB6Variant
    Dim ObjValue As New VB6Variant    ' TryCast is returning system.object - convert to VB6Variant
    If TryCastToVB6Variant(num, ObjValue) Then
      Return ObjValue + var
    End If
    ' An unconvertible object is handled by the variant plus Object overload with the operands
    ' swapped.
    Return var + num
  End Operator

  ' Subtraction operators. . . 
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' CShort(True) is -1, so var - True goes to var + 1: 5 - True gives 6.
    Return var - CShort(num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    ' num - var is computed as -var + num, which depends on the unary minus of VB6Variant.
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    ' In VB, negating a Byte yields a Short, so a Byte of 200 becomes -200 without leaving its
    ' range.
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
    ' Negating the minimum value of Short, Integer or Long does not fit in that same type, so that
    ' single value cannot go through these var + (-num) rewrites.
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
    Return var + (-num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
    Return -var + num
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
    ' A string that IsInteger accepts is subtracted as an Integer, and any other string as a
    ' Double from StrToDbl: "3" takes the Integer overload, "2.5" the Double one.
    If IsInteger(num) Then Return var - CInt(num)
    Return var - StrToDbl(num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
    If IsInteger(num) Then Return CInt(num) - var
    Return StrToDbl(num) - var
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal str As Char) As String
    ' Like the Char addition operators, the result comes back as String: Integer 7 - "2"c gives
    ' "5".
    Return CStr(var - CStr(str))
  End Operator
  Public Overloads Shared Operator -(ByVal str As Char, ByVal var As VB6Variant) As String
    Return CStr(CStr(str) - var)
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
    ' As with addition, a Null right operand wins over every left type, Empty included.
    If var2.VarType = VariantType.Null Then Return var2
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        ' Empty counts as zero, so the result is the negation of var2.
        Return -var2
      Case VariantType.Short, VariantType.Boolean
        ' Each numeric case unwraps the left value and re-dispatches to the primitive minus
        ' variant overload, which in turn computes -var2 + primitive.
        Return CShort(var.Value) - var2
      Case VariantType.Byte
        Return CByte(var.Value) - var2
      Case VariantType.Integer
        Return CInt(var.Value) - var2
      Case VariantType.Long
        Return CLng(var.Value) - var2
      Case VariantType.Single
        Return CSng(var.Value) - var2
      Case VariantType.Double
        Return CDbl6(var.Value) - var2
      Case VariantType.String
        ' A String left operand is always parsed as a number, so unlike + the minus operator never
        ' concatenates: "10" - Integer 3 gives 7.
        Return StrToDbl(var.Value) - var2
      Case VariantType.Currency, VariantType.Decimal
        Return CDec(var.Value) - var2
      Case VariantType.Date
        ' The right operand's numeric value from ToNumber is subtracted as a day count, so Date -
        ' Integer 1 gives the previous day.
        Return CType(CDate(var.Value).AddDays(-var2.ToNumber()), VB6Variant)
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator -(ByVal var As VB6Variant, ByVal num As Object) As VB6Variant
    Dim ObjValue As New VB6Variant    ' TryCast is returning system.object - convert to VB6Variant
    ' A convertible object uses the variant minus variant rules.
    If TryCastToVB6Variant(num, ObjValue) Then
      Return var - ObjValue
    End If
    If TypeOf num Is String Then
      ' Strings are parsed with StrToDbl, so here even integral strings are subtracted as Double.
      Return var - StrToDbl(CStr(num))
    End If
    Return var - CDbl6(num)
  End Operator
  Public Overloads Shared Operator -(ByVal num As Object, ByVal var As VB6Variant) As VB6Variant
    ' num - var is computed as the negation of var - num.
    Return -(var - num)
  End Operator

  ' Multiplication . . . 
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
    ' True converts to -1, so multiplying by True negates the variant.
    Return var * CShort(num)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
    ' Multiplication commutes, so the operands are swapped into the variant-first overload.
    Return var * num
  End Operator
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
    ' Each case multiplies in the type VB picks for the two primitives, and the product is
    ' converted to VB6Variant on return.
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        ' Empty counts as zero, as in the wider overloads below, so Empty times a Byte gives a
        ' typed zero.
        Return 0 * num
      Case VariantType.Short, VariantType.Boolean
        Return CShort(var.Value) * num
      Case VariantType.Byte
        ' Byte times Byte is computed as a Byte in VB, so 200 * 2 = 400 falls outside the 0 to 255
        ' range of a Byte.
        Return CByte(var.Value) * num
      Case VariantType.Integer
        Return CInt(var.Value) * num
      Case VariantType.Long
        Return CLng(var.Value) * CLng(num)
      Case VariantType.Single
        Return CSng(var.Value) * num
      Case VariantType.Double
        Return CDbl(var.Value) * num
      Case VariantType.Date
        ' A Date is multiplied as its numeric day value from CDbl6, so the result is a number, not
        ' a Date.
        Return CDbl6(var.Value) * num
      Case VariantType.String
        ' String variants are parsed with StrToDbl and the product is a Double.
        Return StrToDbl(var.Value) * num
      Case VariantType.Currency, VariantType.Decimal
        ' Currency and Decimal multiply in Decimal and keep the left VarType tag.
        Return New VB6Variant(CDec(var.Value) * num, var.VarType)
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        ' Empty gives a zero of the right operand's type, here a Short.
        Return 0 * num
      Case VariantType.Short, VariantType.Boolean
        Return CShort(var.Value) * num
      Case VariantType.Byte
        Return CByte(var.Value) * num
      Case VariantType.Integer
        Return CInt(var.Value) * num
      Case VariantType.Long
        Return CLng(var.Value) * num
      Case VariantType.Single
        Return CSng(var.Value) * num
      Case VariantType.Double
        Return CDbl(var.Value) * num
      Case VariantType.Date
        Return CDbl6(var.Value) * num
      Case VariantType.String
        Return StrToDbl(var.Value) * num
      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(CDec(var.Value) * num, var.VarType)
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        Return 0 * num
      Case VariantType.Short, VariantType.Boolean
        Return CShort(var.Value) * num
      Case VariantType.Byte
        Return CByte(var.Value) * num
      Case VariantType.Integer
        Return CInt(var.Value) * num
      Case VariantType.Long
        Return CLng(var.Value) * num
      Case VariantType.Single
        Return CSng(var.Value) * num
      Case VariantType.Double
        Return CDbl(var.Value) * num
      Case VariantType.Date
        Return CDbl6(var.Value) * num
      Case VariantType.String
        Return StrToDbl(var.Value) * num
      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(CDec(var.Value) * num, var.VarType)
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        Return 0 * num
      Case VariantType.Short, VariantType.Boolean
        Return CShort(var.Value) * num
      Case VariantType.Byte
        Return CByte(var.Value) * num
      Case VariantType.Integer
        Return CInt(var.Value) * num
      Case VariantType.Long
        Return CLng(var.Value) * num
      Case VariantType.Single
        Return CSng(var.Value) * num
      Case VariantType.Double
        Return CDbl(var.Value) * num
      Case VariantType.Date
        Return CDbl6(var.Value) * num
      Case VariantType.String
        Return StrToDbl(var.Value) * num
      Case VariantType.Currency, VariantType.Decimal
        Return New VB6Variant(CDec(var.Value) * num, var.VarType)
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        ' Empty yields a Single zero.
        Return 0.0F * num
      Case VariantType.Short, VariantType.Boolean
        Return CShort(var.Value) * num
      Case VariantType.Byte
        Return CByte(var.Value) * num
      Case VariantType.Integer
        Return CInt(var.Value) * num
      Case VariantType.Long
        Return CLng(var.Value) * num
      Case VariantType.Single
        Return CSng(var.Value) * num
      Case VariantType.Double
        Return CDbl(var.Value) * num
      Case VariantType.Date
        Return CDbl6(var.Value) * num
      Case VariantType.String
        Return StrToDbl(var.Value) * num
      Case VariantType.Currency
        ' Currency times Single converts the Decimal value to Single, multiplies in Single and
        ' widens to Double, so the result is a Double variant, not Currency.
        Return CDbl(CSng(CDec(var.Value)) * num)
      Case VariantType.Decimal
        ' The multiplication is done in Decimal, so the Decimal digits are kept; CDec raises an
        ' OverflowException for NaN, infinity or values outside the Decimal range.
        Return New VB6Variant(CDec(var.Value) * CDec(num), VariantType.Decimal)
    End Select
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator
  Public Overloads Shared Operator *(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
    Select Case var.VarType
      Case VariantType.Null
        Return var
      Case VariantType.Empty
        ' Empty yields a Double zero. Because 0.0 * infinity is NaN, Empty times PositiveInfinity
        ' gives NaN rather than zero.
        Return 0.0 * num
      Case VariantType.Short, VariantType.Boolean
        Return CShort(var.Value) * num
      Case VariantType.Byte
        Return CByte(var.Value) * num
      Case VariantType.Integer
        Return CInt(var.Value) * num
      Case VariantType.Long
        Return CLng(var.Value) * num
      Case VariantType.Single
        Return CSng(var.Value) * num
      Case VariantType.Double
        Return CDbl(var.Value) * num
      Case VariantType.Date
        Return CDbl6(var.Value) * num
      Case VariantType.String
        Return StrToDbl(var.Value) * num
      Case VariantType.Currency
        ' Currency times Double is computed in Double and returned as a Double variant.
        Return CDbl(CDbl(CDec(var.Value)) * num)
      Case VariantType.Decimal
        ' Decimal times Double converts num with CDec and keeps the Decimal type, as in the Single
        ' overload.
        Return New VB6Variant(CDec(var.Value) * CDec(num), VariantType.Decimal)
    End Select
    ' Char, Object and any other VarType not listed above reach TypeMismatch.
    TypeMismatch(Nothing)
  End Operator
  Public Overloads Shared Operator *(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
    Return var * num
  End Operator
End Structure
