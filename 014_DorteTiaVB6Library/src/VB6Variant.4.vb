' Implements multiplication, division and integer division between a VB6Variant and Decimal, Date,
' String, Char, Object, Boolean, integer, floating-point or other VB6Variant operands. Each
' overload either reads the variant's VarType and does the arithmetic itself, or first normalises
' its argument (Char to String, String to Double, Object to VB6Variant) and hands off to another
' overload. A single expression can therefore pass through two or three operators before any
' numbers are combined. A Null operand is returned as the result, and VarTypes a branch does not
' list reach TypeMismatch. For non-Decimal variants, whether a Decimal or a Double result is built
' depends on the shared TreatCurrencyAsDecimal setting.
Option Explicit On
Option Strict On

Imports System.Collections
Imports System.ComponentModel
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Structure VB6Variant
    Implements IConvertible, IEnumerable

#Region "Fields"

#End Region

#Region "Math Operators"

#Region "Multiplication"

    ''' <summary>
    ''' Multiplies by a Decimal; the branch chosen by the variant's VarType decides whether the
    ''' product is stored as Decimal, Currency-tagged or Double.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        ' Numeric targets control the type of the result, but decimal is always a decimal.
        Select Case var.VarType
            Case VariantType.Null
                ' Null propagates: the Null variant itself is the product, whatever num is.
                Return var
            Case VariantType.Empty
                ' Empty counts as zero, so the product is a Decimal zero converted to a
                ' VB6Variant.
                Return CType(0D * num, VB6Variant)
            Case VariantType.Short, VariantType.Integer, VariantType.Byte,
                 VariantType.Boolean, VariantType.Long, VariantType.Currency
                ' Integral, Boolean and Currency values are multiplied exactly in Decimal and
                ' tagged with CurrencyVariantType. For example, Integer 3 times 1.5D gives 4.5
                ' carrying that tag.
                Return New VB6Variant(CDec(var.Value) * num, CurrencyVariantType)
            Case VariantType.Single, VariantType.Double, VariantType.String, VariantType.Date
                ' Conversion of floating point datatypes can be eighter to currency or double
                If TreatCurrencyAsDecimal Then
                    ' With TreatCurrencyAsDecimal set, floating, String and Date values go through
                    ' CDec6 and the product stays Decimal.
                    Return New VB6Variant(CDec6(var.Value) * num, VariantType.Decimal)
                Else
                    ' Without the setting, both sides become Double, so Double 0.1 times 3D gives
                    ' a Double product that carries binary rounding.
                    Return New VB6Variant(CDbl6(var.Value) * CDbl(num), VariantType.Double)
                End If
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * num, VariantType.Decimal)
            Case Else
                TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    ''' <summary>
    ''' Multiplication is commutative here, so the Decimal-on-the-left form reuses the
    ''' variant-on-the-left branch logic.
    ''' </summary>
    Public Shared Operator *(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' Multiplies by a Date, which is first turned into a number by CDbl6. The result is never a
    ''' Date.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        ' Numeric targets control the type of the result, but decimal is always a decimal.
        Select Case var.VarType
            Case VariantType.Null
                Return var
            Case VariantType.Empty
                ' Empty counts as zero and yields a Double zero rather than a Decimal one.
                Return CType(0R, VB6Variant)
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency,
                 VariantType.String, VariantType.Boolean, VariantType.Byte, VariantType.Long, VariantType.Date
                ' Every listed type is combined as Double, including Currency, so the product is a
                ' Double variant.
                Return CType(CDbl6(var.Value) * CDbl6(num), VB6Variant)
            Case VariantType.Decimal
                ' A Decimal variant keeps Decimal precision by converting the date with CDec6
                ' instead.
                Return New VB6Variant(CDec(var.Value) * CDec6(num), VariantType.Decimal)
            Case Else
                TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' Chooses between an Integer and a Double multiplication depending on whether IsInteger
    ''' accepts the text, so "4" keeps integer semantics while "4.5" goes through StrToDbl.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        If IsInteger(num) Then
            Return var * CInt(num)
        Else
            Return var * StrToDbl(num)
        End If
    End Operator

    Public Shared Operator *(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' A Char is treated as a one-character string, multiplied through the String overload, and the
    ''' product is then converted back with CStr, so the result is text rather than a variant.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var * CStr(str))
    End Operator

    Public Shared Operator *(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) * var)
    End Operator

    ''' <summary>
    ''' Multiplies two variants by converting the left one to its own .NET type and reusing the
    ''' overloads that take that primitive on the left. The right variant's type then steers the
    ''' result type.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        ' A Null right operand is checked before the left type, so Null on either side gives Null.
        If var2.IsNull Then Return var2
        Select Case var.VarType
            Case VariantType.Null : Return var
            ' Empty on the left acts as Integer 0 and defers to the Integer-left multiplication.
            Case VariantType.Empty : Return 0 * var2
            ' Boolean is widened to Short here, so True multiplies as -1 under the usual VB
            ' conversion.
            Case VariantType.Boolean, VariantType.Short : Return CShort(var.Value) * var2
            Case VariantType.Byte : Return CByte(var.Value) * var2
            Case VariantType.Integer : Return CInt(var.Value) * var2
            Case VariantType.Long : Return CLng(var.Value) * var2
            Case VariantType.Single : Return CSng(var.Value) * var2
            Case VariantType.Double : Return CDbl(var.Value) * var2
            Case VariantType.Date : Return CDbl6(var.Value) * var2
            ' String text is parsed by StrToDbl, so a numeric string always multiplies as Double,
            ' unlike the String-operand overload, which can pick Integer.
            Case VariantType.String : Return StrToDbl(var.Value) * var2
            Case VariantType.Currency, VariantType.Decimal
                ' Currency or Decimal times Empty is a zero that keeps the left variant's own
                ' VarType.
                If var2.VarType = VariantType.Empty Then
                    Return New VB6Variant(0, var.VarType)
                End If

                If var.VarType = VariantType.Decimal OrElse var2.VarType = VariantType.Decimal Then
                    ' If either side is Decimal, both values go through CDec and the result is
                    ' Decimal.
                    Return New VB6Variant(CDec(var.Value) * CDec(var2.Value), VariantType.Decimal)
                Else
                    ' Currency times a non-Decimal value mixes Decimal and Double, which VB
                    ' evaluates as Double. For example, Currency 2.5 times Integer 4 becomes
                    ' Double 10.
                    Return CType(CDbl6(CDec(var.Value) * CDbl6(var2.Value)), VB6Variant)
                End If
            Case Else
                TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    ''' <summary>
    ''' An Object operand is first offered to TryCastToVB6Variant and, on success, multiplied as a
    ''' variant. Otherwise strings go through StrToDbl and anything else through CDbl6, in that
    ''' order.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, num As Object) As VB6Variant
        Dim varNum As New VB6Variant
        If TryCastToVB6Variant(num, varNum) Then
            Return var * varNum
        ElseIf TypeOf num Is String Then
            Return var * StrToDbl(num)
        Else
            Return var * CDbl6(num)
        End If
    End Operator

    Public Shared Operator *(ByVal num As Object, var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

#End Region

#Region "Division"

#Region "Division: Bool"

    ''' <summary>
    ''' Dividing by a Boolean picks the divisor type from the variant: Single stays Single, Decimal
    ''' stays Decimal, a String variant receives the Boolean converted through VB6Variant and
    ''' StrToDbl, and all other types use Double. Under the usual VB conversion, True becomes -1, so
    ''' Double 6 divided by True gives -6. False becomes 0, which the Double or Single overload
    ''' reports through RaiseDivisionByZeroError.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Single
                Return var / CSng(num)
            Case VariantType.String
                Return var / StrToDbl(CType(num, VB6Variant))
            Case VariantType.Decimal
                Return var / CDec(num)
            Case Else
                Return var / CDbl(num)
        End Select
    End Operator

    ''' <summary>
    ''' Mirrors the previous operator with the Boolean as dividend, converting it to the type the
    ''' variant's VarType calls for and then using the primitive-left overload.
    ''' </summary>
    Public Shared Operator /(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Single
                Return CSng(num) / var
            Case VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / var
            Case VariantType.Decimal
                Return CDec(num) / var
            Case Else
                Return CDbl(num) / var
        End Select
    End Operator

#End Region

#Region "Division: Byte"

    ''' <summary>
    ''' Byte divisors follow the same mapping as Boolean. The Decimal branch widens through CInt
    ''' before CDec.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Single
                Return var / CSng(num)
            Case VariantType.String
                Return var / StrToDbl(CType(num, VB6Variant))
            Case VariantType.Decimal
                Return var / CDec(CInt(num))
            Case Else
                Return var / CDbl(num)
        End Select
    End Operator

    Public Shared Operator /(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Single
                Return CSng(num) / var
            Case VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / var
            Case VariantType.Decimal
                Return CDec(CInt(num)) / var
            Case Else
                Return CDbl(num) / var
        End Select
    End Operator

#End Region

#Region "Division: Short"

    ''' <summary>
    ''' Short divisors use the same mapping: Single, String and Decimal variants get matching
    ''' divisor types, and everything else divides as Double.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Single
                Return var / CSng(num)
            Case VariantType.String
                Return var / StrToDbl(CType(num, VB6Variant))
            Case VariantType.Decimal
                Return var / CDec(CInt(num))
            Case Else
                Return var / CDbl(num)
        End Select
    End Operator

    Public Shared Operator /(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Single
                Return CSng(num) / var
            Case VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / var
            Case VariantType.Decimal
                Return CDec(CInt(num)) / var
            Case Else
                Return CDbl(num) / var
        End Select
    End Operator

#End Region

#Region "Division: Integer"

    ''' <summary>
    ''' An Integer divisor has no Single branch, so a Single variant divided by an Integer goes
    ''' through the Double overload and yields a Double.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Decimal
                Return var / CDec(num)
            Case VariantType.String
                Return var / StrToDbl(CType(num, VB6Variant))
            Case Else
                Return var / CDbl(num)
        End Select
    End Operator

    Public Shared Operator /(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Decimal
                Return CDec(num) / var
            Case VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / var
            Case Else
                Return CDbl(num) / var
        End Select
    End Operator

#End Region

#Region "Division: Long"

    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        ' A Long is always turned into a Double. A Decimal variant still ends up Decimal, because
        ' the Double overload converts back with CDec for that VarType.
        Return var / CDbl(num)
    End Operator

    Public Shared Operator /(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) / var
    End Operator

#End Region

#Region "Division: Single"

    ''' <summary>
    ''' Null is tested before zero, so Null divided by 0 returns Null instead of reporting division
    ''' by zero.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        ' Numeric targets control the type of the result.
        If var.IsNull Then Return var

        If num = 0 Then RaiseDivisionByZeroError(var, CType(num, VB6Variant))

        Select Case var.VarType
            Case VariantType.Empty, VariantType.Short, VariantType.Integer, VariantType.Single,
                 VariantType.Boolean, VariantType.Byte, VariantType.Long
                ' Integral, Boolean, Single and Empty dividends are divided in Double via CDbl6
                ' and then narrowed with CSng, so the quotient is stored as Single.
                Return CType(CSng(CDbl6(var.Value) / num), VB6Variant)
            Case VariantType.Double, VariantType.Currency
                ' Double and Currency dividends keep the Double quotient produced by dividing by
                ' the Single.
                Return CType(CDbl(var.Value) / num, VB6Variant)
            Case VariantType.Date
                Return CType(CDbl6(var.Value) / num, VB6Variant)
            Case VariantType.String
                Return CType(StrToDbl(var.Value) / num, VB6Variant)
            Case VariantType.Decimal
                ' A Decimal dividend converts the Single divisor with CDec so the quotient remains
                ' Decimal.
                Return New VB6Variant(CDec(var.Value) / CDec(num), VariantType.Decimal)
            Case Else
                TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    ''' <summary>
    ''' Divides a Single by a variant. Each branch converts the divisor, checks it for zero, and
    ''' only then divides, with the divisor's type deciding the result type.
    ''' </summary>
    Public Shared Operator /(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Null
                Return var
            Case VariantType.Empty
                ' Empty counts as zero, so it is reported as division by zero rather than giving a
                ' quotient.
                RaiseDivisionByZeroError(CType(num, VB6Variant), var)
            Case VariantType.Short, VariantType.Single,
                 VariantType.Boolean, VariantType.Byte
                Dim d = CSng(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                ' Single divided by Single stays Single. For example, 3 divided by Short 2 gives
                ' 1.5 as a Single.
                Return CType(num / d, VB6Variant)
            Case VariantType.Integer, VariantType.Double, VariantType.Currency, VariantType.Long
                Dim d = CDbl(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                ' Integer, Long, Currency and Double divisors are taken as Double, so these
                ' quotients are Double.
                Return CType(num / d, VB6Variant)
            Case VariantType.Date, VariantType.String
                ' Date and String divisors are both parsed through StrToDbl before the zero test.
                Dim d = StrToDbl(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                Return CType(num / d, VB6Variant)
            Case VariantType.Decimal
                Dim d = CDec(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                ' The Single dividend is converted with the Decimal constructor so the quotient
                ' keeps Decimal precision.
                Return New VB6Variant(New Decimal(num) / d, VariantType.Decimal)
        End Select

        ' Branches that do not return a value fall through to TypeMismatch here.
        TypeMismatch(Nothing)
        Return Nothing
    End Operator

#End Region

#Region "Division: Double"

    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        ' Numeric targets control the type of the result.
        If var.IsNull Then Return var

        ' A zero divisor is reported only after a Null dividend has already been returned.
        If num = 0 Then RaiseDivisionByZeroError(var, CType(num, VB6Variant))

        Select Case var.VarType
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency,
                 VariantType.Boolean, VariantType.Byte, VariantType.Long
                ' Every integral, Boolean, Single, Double and Currency dividend is divided as
                ' Double.
                Return CType(CDbl(var.Value) / num, VB6Variant)
            Case VariantType.Empty, VariantType.Date, VariantType.String
                ' Empty, Date and String dividends are all turned into numbers by StrToDbl.
                Return CType(StrToDbl(var.Value) / num, VB6Variant)
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) / CDec(num), VariantType.Decimal)
            Case Else
                TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    ''' <summary>
    ''' Divides a Double by a variant; the conversion and zero checks match the Single form, but
    ''' every non-Decimal quotient is Double.
    ''' </summary>
    Public Shared Operator /(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Null
                Return var
            Case VariantType.Empty
                ' Empty is treated as a zero divisor.
                RaiseDivisionByZeroError(CType(num, VB6Variant), var)
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency,
                 VariantType.Boolean, VariantType.Byte, VariantType.Long
                Dim d = CDbl(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                Return CType(num / d, VB6Variant)
            Case VariantType.Date, VariantType.String
                Dim d = StrToDbl(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                Return CType(num / d, VB6Variant)
            Case VariantType.Decimal
                Dim d = CDec(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                Return New VB6Variant(New Decimal(num) / d, VariantType.Decimal)
        End Select

        TypeMismatch(Nothing)
        Return Nothing
    End Operator

#End Region

#Region "Division: Decimal"

    ''' <summary>
    ''' Dividing by a Decimal gives a Decimal when the variant is Decimal, or when
    ''' TreatCurrencyAsDecimal is set. Otherwise the quotient is built as a Double.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        ' Numeric targets control the type of the result, but decimal is always a decimal.
        If var.IsNull Then Return var

        If num = 0 Then RaiseDivisionByZeroError(var, CType(num, VB6Variant))

        Select Case var.VarType
            ' Empty divided by a nonzero Decimal is a Decimal zero.
            Case VariantType.Empty : Return CType(0D, VB6Variant)
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency,
                 VariantType.Date, VariantType.String, VariantType.Boolean, VariantType.Byte, VariantType.Long
                ' Conversion of floating point datatypes can be eighter to currency or double
                If TreatCurrencyAsDecimal Then
                    Return New VB6Variant(CDec(var.Value) / num, VariantType.Decimal)
                Else
                    ' Without the Decimal setting, the dividend is parsed with StrToDbl and
                    ' divided as Double.
                    Return New VB6Variant(StrToDbl(var.Value) / CDbl(num), VariantType.Double)
                End If
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) / num, VariantType.Decimal)
            Case Else
                TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    ''' <summary>
    ''' Divides a Decimal by a variant. Non-Decimal divisors are zero-checked through StrToDbl
    ''' first, and only then is the Decimal or Double path chosen.
    ''' </summary>
    Public Shared Operator /(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        Select Case var.VarType
            Case VariantType.Null
                Return var
            Case VariantType.Empty
                ' Empty is treated as a zero divisor.
                RaiseDivisionByZeroError(CType(num, VB6Variant), var)
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency,
                 VariantType.Date, VariantType.String, VariantType.Boolean, VariantType.Byte, VariantType.Long
                Dim d = StrToDbl(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)

                ' Conversion of floating point datatypes can be eighter to currency or double
                If TreatCurrencyAsDecimal Then
                    Return New VB6Variant(num / CDec(var.Value), VariantType.Decimal)
                Else
                    ' In Double mode the divisor is re-read with CDbl6, while the zero check above
                    ' used StrToDbl.
                    Return New VB6Variant(CDbl(num) / CDbl6(var.Value), VariantType.Double)
                End If
            Case VariantType.Decimal
                Dim d = CDec(var.Value)
                If d = 0 Then RaiseDivisionByZeroError(CType(num, VB6Variant), var)
                Return New VB6Variant(num / d, VariantType.Decimal)
        End Select

        TypeMismatch(Nothing)
        Return Nothing
    End Operator

#End Region

#Region "Division: Object"

    ''' <summary>
    ''' String operands are always parsed as Double here, unlike multiplication, which can take an
    ''' Integer path.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return var / StrToDbl(num)
    End Operator

    Public Shared Operator /(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return StrToDbl(num) / var
    End Operator

    ''' <summary>
    ''' A Char divisor is divided as a one-character string through the String overload, and the
    ''' quotient is returned as text via CStr.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var / CStr(str))
    End Operator

    Public Shared Operator /(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) / var)
    End Operator

    ''' <summary>
    ''' Divides two variants. The left one is converted to its own .NET type and passed to the
    ''' primitive-left overload, which then inspects the right variant.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        ' Numeric targets control the type of the result.
        If var.IsNull Then Return var
        If var2.IsNull Then Return var2

        Select Case var.VarType
            ' Empty on the left acts as Integer 0, so the quotient is zero unless the divisor is
            ' zero or Empty.
            Case VariantType.Empty : Return 0 / var2
            ' Unlike multiplication, Boolean stays Boolean here and uses the Boolean-left division
            ' rules.
            Case VariantType.Boolean : Return CBool(var.Value) / var2
            Case VariantType.Byte : Return CByte(var.Value) / var2
            Case VariantType.Short : Return CShort(var.Value) / var2
            Case VariantType.Integer : Return CInt(var.Value) / var2
            Case VariantType.Long : Return CLng(var.Value) / var2
            Case VariantType.Single : Return CSng(var.Value) / var2
            Case VariantType.Double : Return CDbl(var.Value) / var2
            Case VariantType.String : Return StrToDbl(var.Value) / var2
            Case VariantType.Date : Return CDbl6(var.Value) / var2
            ' Currency is converted through CDbl6, so a Currency dividend divides in Double.
            Case VariantType.Currency : Return CDbl6(var.Value) / var2
            ' Only a Decimal dividend is handled in place: the divisor is converted to Decimal,
            ' checked for zero, and the quotient stays Decimal.
            Case VariantType.Decimal
                Select Case var2.VarType
                    Case VariantType.Empty
                        RaiseDivisionByZeroError(var, var2)
                    Case VariantType.String, VariantType.Date
                        ' String and Date divisors are converted with CDec6, while plain numeric
                        ' ones use CDec.
                        Dim d = CDec6(var2.Value)
                        If d = 0 Then RaiseDivisionByZeroError(var, var2)
                        Return New VB6Variant(CDec(var.Value) / d, VariantType.Decimal)
                    Case VariantType.Boolean, VariantType.Byte, VariantType.Short, VariantType.Integer, VariantType.Long,
                         VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Decimal
                        Dim d = CDec(var2.Value)
                        If d = 0 Then RaiseDivisionByZeroError(var, var2)
                        Return New VB6Variant(CDec(var.Value) / d, VariantType.Decimal)
                End Select
        End Select

        ' Dividends or Decimal-case divisors of types not listed above fall through to
        ' TypeMismatch.
        TypeMismatch(Nothing)
        Return Nothing
    End Operator

    ''' <summary>
    ''' Tries TryCastToVB6Variant first. Any Object that cannot be cast is parsed with StrToDbl,
    ''' with no separate numeric path as in multiplication.
    ''' </summary>
    Public Shared Operator /(ByVal var As VB6Variant, num As Object) As VB6Variant
        Dim varNum As New VB6Variant
        If TryCastToVB6Variant(num, varNum) Then
            Return var / varNum
        Else
            Return var / StrToDbl(num)
        End If
    End Operator

    ''' <summary>
    ''' Same conversion for an Object dividend, using the variant-by-variant operator when the cast
    ''' succeeds.
    ''' </summary>
    Public Shared Operator /(ByVal num As Object, var As VB6Variant) As VB6Variant
        Dim varNum As New VB6Variant
        If TryCastToVB6Variant(num, varNum) Then
            Return varNum / var
        Else
            Return StrToDbl(num) / var
        End If
    End Operator

#End Region

#Region "IntegerDivision"

    ''' <summary>
    ''' Integer division by a Boolean converts it with CInt and defers to the Integer overload of \.
    ''' True becomes -1, so 7 \ True is the same as 7 \ -1.
    ''' </summary>
    Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return var \ CInt(num)
    End Operator

#End Region

#End Region

#End Region

End Structure
