' Gives the variant structure VB6-style behaviour: detecting a missing argument, naming its type,
' converting to numbers and dates, reading array bounds, converting to and from other types, and
' the unary minus, Not, truth-test, & and + operators. Most operators switch on VarType, let Null
' pass through unchanged, and treat Empty as zero or an empty string. Anything unsupported is
' reported through VB6Errors. Dates and numbers are related as day counts from 12/30/1899, so the
' numeric conversions and date arithmetic share that base. The reversed-operand + overloads
' forward to the variant-first ones, so each sum is worked out in one place.
Imports System.Collections
Imports System.ComponentModel
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Diagnostics


Partial Public Structure VB6Variant
    Implements IEnumerable, IConvertible

    ''' <summary>
    ''' A missing argument is marked by an Error variant holding this exact sentinel text with a
    ''' trailing vertical tab and form feed; any other Error value reports False.
    ''' </summary>
    Friend ReadOnly Property IsMissing As Boolean
        <DebuggerStepThrough()> Get
            Return (IsError AndAlso ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(Value))
        End Get
    End Property

#Region "Internal Implementation"

    ''' <summary>
    ''' Masks off the Array flag so an array is named by its element type, then adds "()" back.
    ''' Short maps to "Integer" and Integer/Long map to "Long", following the VB6 names for 16- and
    ''' 32-bit integers.
    ''' </summary>
    Friend ReadOnly Property TypeName As String
        <DebuggerStepThrough()> Get
            ' This can return
            ' -> Empty
            ' -> Boolean, Integer, Long, Single, Double, Decimal
            ' -> String
            ' -> Object Type
            ' -> Array Dimensions

            Dim res As String
            Select Case (VarType And (Not VariantType.Array))
                Case VariantType.Empty : res = "Empty"
                Case VariantType.Error : res = "Error"
                Case VariantType.Boolean : res = "Boolean"
                Case VariantType.Byte : res = "Byte"
                Case VariantType.String, VariantType.Char : res = "String"
                Case VariantType.Currency : res = "Currency"
                Case VariantType.Decimal : res = "Decimal"
                Case VariantType.Date : res = "Date"
                Case VariantType.Double : res = "Double"
                Case VariantType.Integer, VariantType.Long : res = "Long"
                Case VariantType.Short : res = "Integer"
                Case VariantType.Single : res = "Single"
                Case VariantType.Variant : res = "Variant"
                Case VariantType.DataObject, VariantType.UserDefinedType : res = "Object"
                Case Else
                    ' VarType values not listed, including Object and Null, go straight to
                    ' TypeName6 on the value and skip the Null and "()" adjustments below.
                    Return VB6Methods.TypeName6(Value)
            End Select
            ' A listed type is renamed "Null" when IsNull is set.
            If IsNull Then res = "Null"
            ' An array of Double gives "Double()".
            If (VarType And VariantType.Array) <> 0 Then res &= "()"
            Return res
        End Get
    End Property

#End Region

#Region "Implicit Conversions: ToNum, ToDate"

    ''' <summary>
    ''' Empty counts as 0, numeric, Boolean and String values go through CDbl, and anything else is
    ''' reported as a type mismatch.
    ''' </summary>
    Public Function ToNumber() As Double
        Select Case VarType
            Case VariantType.Empty : Return 0
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Boolean, VariantType.Decimal, VariantType.Byte, VariantType.Long : Return CDbl(Value)
            ' Whole days from 12/30/1899, so 1/1/1900 gives 2; the time of day is not counted.
            Case VariantType.Date : Return CDate(Value).Subtract(#12/30/1899#).Days
            Case VariantType.String : Return CDbl(Value)
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return 0
        End Select
    End Function

    Public Function ToDate() As Date
        Select Case VarType
            ' Numbers are read as days after 12/30/1899, so 1.5 becomes 12/31/1899 at noon.
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Boolean, VariantType.Decimal, VariantType.Byte, VariantType.Long : Return #12/30/1899#.AddDays(CDbl(Value))
            Case VariantType.Date : Return CDate(Value)
            ' Strings are parsed by CDate6 rather than CDate.
            Case VariantType.String : Return VB6Methods.CDate6(Value)
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return #12/30/1899#
        End Select
    End Function

    ''' <summary>
    ''' Int floors before the range check, so -2.5 becomes -3, and 3000000000 raises run-time error
    ''' 6 (overflow) instead of wrapping.
    ''' </summary>
    Private Function ToInt32() As Int32
        Dim val As Double = Int(CDbl(Me.Value))
        ' Verify that the result is within the bounds of the target type.
        If val < Int32.MinValue OrElse val > Int32.MaxValue Then
            ' Generate an overflow error.
            Err.Raise(6)
        End If
        Return CType(val, Int32)
    End Function

    ''' <summary>
    ''' Shared counterpart of the Date case in ToNumber, with the same 12/30/1899 base and whole-day
    ''' count.
    ''' </summary>
    Private Shared Function ToNumber(ByVal value As Date) As Double
        Return value.Subtract(#12/30/1899#).Days
    End Function

#End Region

#Region "Array Support"

    ''' <summary>
    ''' Rank is 1-based as in VB6 and is shifted to the 0-based dimension index of System.Array; a
    ''' rank beyond the array's dimensions makes GetLowerBound throw IndexOutOfRangeException.
    ''' </summary>
    Public Function LBound(Optional ByVal rank As Integer = 1) As Integer
        Dim arr As Array = GetInnerArray()
        Return arr.GetLowerBound(rank - 1)
    End Function

    ''' <summary>
    ''' Same rank shift as LBound, reading the upper bound instead.
    ''' </summary>
    Public Function UBound(Optional ByVal rank As Integer = 1) As Integer
        Dim arr As Array = GetInnerArray()
        Return arr.GetUpperBound(rank - 1)
    End Function

    ''' <summary>
    ''' Shared guard for LBound and UBound: a non-array or missing argument is a type mismatch, and
    ''' an array flag with no array behind it is subscript out of range.
    ''' </summary>
    Private Function GetInnerArray() As Array
        If Not IsArray OrElse IsMissing Then VB6Errors.TypeMismatch(Nothing)
        Dim arr As Array = DirectCast(Value, Array)
        If arr Is Nothing Then VB6Errors.SubscriptOutOfRange(Nothing)
        Return arr
    End Function

#End Region

#Region "Custom Conversions"

    Public Shared Function ConvertToType(Of T)(ByVal var As VB6Variant) As T
        ' Null, or an Empty variant marked as explicitly created, is reported as object required
        ' before any conversion; an implicit Empty goes on to CType.
        If (var.IsEmpty AndAlso var.ExplicitlyCreated) OrElse var.IsNull Then
            VB6Errors.ObjectRequired(Nothing)
        End If
        Try
            Return CType(var.Value, T)
        Catch ex As Exception
            ' Any conversion exception becomes a type mismatch, with Nothing, the default of T,
            ' returned after the report.
            VB6Errors.TypeMismatch(Nothing)
            Return Nothing
        End Try
    End Function

    Public Shared Function ConvertFromType(Of T)(ByVal obj As T) As VB6Variant
        ' Boxes obj and hands it to the Object constructor.
        Return New VB6Variant(CObj(obj))
    End Function

    Public Function Clone() As VB6Variant
        ' Hands the Object constructor a boxed copy of this structure.
        Return New VB6Variant(CObj(Me))
    End Function

#End Region

#Region "- (unary minus)"

    ''' <summary>
    ''' The three StrToDbl overloads funnel text into the String one, so it is checked for
    ''' True/False before CDbl6; non-string values go to CDbl6 directly.
    ''' </summary>
    Private Shared Function StrToDbl(ByVal var As VB6Variant) As Double
        If var.VarType = VariantType.String Then
            Return StrToDbl(var.Value.ToString())
        Else
            Return VB6Methods.CDbl6(CObj(var))
        End If
    End Function

    ''' <summary>
    ''' A runtime String is redirected to the String overload through DirectCast.
    ''' </summary>
    Private Shared Function StrToDbl(ByVal obj As Object) As Double
        If TypeOf obj Is String Then
            Return StrToDbl(DirectCast(obj, String))
        Else
            Return VB6Methods.CDbl6(obj)
        End If
    End Function

    Private Shared Function StrToDbl(ByVal value As String) As Double
        ' The comparison ignores case, so "true" and "FALSE" are both reported as a type mismatch,
        ' while numeric text such as "12.5" goes on to CDbl6.
        If String.Compare(value, "True", True) = 0 OrElse String.Compare(value, "False", True) = 0 Then
            VB6Errors.TypeMismatch(Nothing)
        End If

        Return VB6Methods.CDbl6(value)
    End Function

    ''' <summary>
    ''' Applies the same case-insensitive True/False check as the String StrToDbl but converts
    ''' nothing; a Nothing value is skipped.
    ''' </summary>
    Private Shared Sub CheckTrueFalseString(ByVal var As VB6Variant)
        If var.VarType = VariantType.String AndAlso var.Value IsNot Nothing Then
            Dim s As String = var.Value.ToString()
            If String.Compare(s, "True", True) = 0 OrElse String.Compare(s, "False", True) = 0 Then
                VB6Errors.TypeMismatch(Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each numeric case negates in the variant's own type, so Boolean True (-1 as a Short) becomes
    ''' 1. Null comes back unchanged and Empty becomes Short 0.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant) As VB6Variant
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return New VB6Variant(CShort(0))
            Case VariantType.Short, VariantType.Boolean : Return -CShort(var.Value)
            Case VariantType.Byte : Return -CByte(var.Value)
            Case VariantType.Integer : Return -CInt(var.Value)
            Case VariantType.Long : Return -CLng(var.Value)
            Case VariantType.Single : Return CType(-CSng(var.Value), Single)
            Case VariantType.Double : Return -VB6Methods.CDbl6(var.Value)
            ' Strings go through StrToDbl, so "2" yields Double -2 and "True" is a type mismatch.
            Case VariantType.String : Return -StrToDbl(var.Value)
            ' Currency and Decimal stay Decimal through Decimal.Negate.
            Case VariantType.Currency, VariantType.Decimal : Return Decimal.Negate(CDec(var.Value))
            ' Dates are negated as their day number from DateToDouble6.
            Case VariantType.Date : Return -VB6Support.DateToDouble6(var.Value)
            Case Else
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

#End Region

#Region "AND/OR/NOT/XOR"

    ''' <summary>
    ''' Works from the string form: "True"/"False" parse as Boolean, ignoring case. Otherwise any
    ''' text that parses as a Double under the current culture is true when nonzero, so "0" is False
    ''' and "2.5" is True. Text that is neither is a type mismatch.
    ''' </summary>
    Public Shared Operator IsTrue(ByVal var As VB6Variant) As Boolean
        ' Null and Empty are false rather than errors, so an If on them skips its branch.
        If var.VarType = VariantType.Null OrElse var.VarType = VariantType.Empty Then Return False

        Dim s As String = var.GetStringValue()

        Dim b As Boolean = False
        If Boolean.TryParse(s, b) Then Return b

        Dim c As Double = 0
        If Double.TryParse(s, c) Then Return c <> 0

        VB6Errors.TypeMismatch(Nothing)
        Return False
    End Operator

    Public Shared Operator IsFalse(ByVal var As VB6Variant) As Boolean
        ' Defined by negating the CBool conversion of the variant, not by calling IsTrue.
        Return Not CBool(var)
    End Operator

    ''' <summary>
    ''' Integers get a bitwise complement in their own width, so Not Byte 5 is 250 and Not Long 5 is
    ''' -6; Boolean is negated logically.
    ''' </summary>
    Public Shared Operator Not(ByVal var As VB6Variant) As VB6Variant
        Select Case var.VarType
            Case VariantType.Null : Return var
            ' Empty acts as Short 0, giving -1.
            Case VariantType.Empty : Return Not CShort(0)
            Case VariantType.Boolean : Return Not CBool(var.Value)
            Case VariantType.Byte : Return CType(255 - CByte(var.Value), Byte)
            Case VariantType.Integer : Return Not CInt(var.Value)
            Case VariantType.Long : Return Not CLng(var.Value)
            ' Fractional types floor through ToInt32 first: Not 2.7 is Not 2, which is -3, and
            ' values outside the Int32 range raise error 6.
            Case VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Decimal : Return Not var.ToInt32()
            ' CType rounds the string's number with banker's rounding, so "2.5" becomes 2 and the
            ' result is -3.
            Case VariantType.String : Return Not CType(StrToDbl(var.Value), Integer)
            Case Else
                ' Short and any other unlisted type land here and are converted with CInt, so a
                ' Short gives an Integer result.
                Return Not CInt(var.Value)
        End Select
    End Operator

#End Region

#Region "String Concatenation"

    Public Shared Operator &(ByVal var As VB6Variant, ByVal str As String) As String
        ' FixNullString runs on the string operand before it is used.
        str = Functions.FixNullString(str)
        Select Case var.VarType
            ' Empty and Null add nothing, so Null & "a" is "a"; any other variant contributes its
            ' ToString text.
            Case VariantType.Empty, VariantType.Null : Return str
            Case Else : Return var.ToString() + str
        End Select
    End Operator

    ''' <summary>
    ''' Mirror of the variant-first operator, with the string on the left.
    ''' </summary>
    Public Shared Operator &(ByVal str As String, ByVal var As VB6Variant) As String
        str = Functions.FixNullString(str)
        Select Case var.VarType
            Case VariantType.Empty, VariantType.Null : Return str
            Case Else : Return str + var.ToString
        End Select
    End Operator

    Public Shared Operator &(ByVal var As VB6Variant, ByVal str As Char) As String
        ' A Char operand becomes a one-character string and reuses the String overloads.
        Return var & CStr(str)
    End Operator

    Public Shared Operator &(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(str) & var
    End Operator

    ''' <summary>
    ''' An object that TryCastToVB6Variant accepts goes through the variant &amp; variant operator,
    ''' and that result is converted back to String; otherwise the FixNullString result is used as
    ''' the string operand.
    ''' </summary>
    Public Shared Operator &(ByVal var As VB6Variant, ByVal num As Object) As String
        Dim temp As New VB6Variant
        If TryCastToVB6Variant(num, temp) Then Return CType(var & temp, String)

        Return var & Functions.FixNullString(num)
    End Operator

    ''' <summary>
    ''' Same as above, with the object on the left.
    ''' </summary>
    Public Shared Operator &(ByVal num As Object, ByVal var As VB6Variant) As String
        Dim temp As New VB6Variant
        If TryCastToVB6Variant(num, temp) Then Return CType(temp & var, String)

        Return Functions.FixNullString(num) & var
    End Operator

    Public Shared Operator &(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        If var.VarType = VariantType.Null AndAlso var2.VarType = VariantType.Null Then Return var ' Asymmetry with '+' operator

        ' Empty & Null reaches here and gives "", because the string overload drops the Null side;
        ' Null & 5 gives "5".
        If var.VarType = VariantType.Empty OrElse var.VarType = VariantType.Null Then Return "" & var2
        If var2.VarType = VariantType.Empty OrElse var2.VarType = VariantType.Null Then Return var & ""

        ' Both sides are joined as ToString text, so 1 & 2 is "12".
        Return var.ToString() & var2.ToString()
    End Operator

#End Region

#Region "+ Overloads"

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        ' Boolean converts to Short first, with True becoming -1, so Short 5 + True is 4.
        Return var + CShort(num)
    End Operator

    Public Shared Operator +(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        ' Reversed operands forward to the variant-first overload, as every reversed + overload
        ' below does.
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        ' Null propagates and Empty yields the number alone. Numeric cases add in VB's widened
        ' type of the two operands, so Short 5 + Byte 3 gives Short 8.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            ' Strings are converted by StrToDbl, so "1.5" + 2 yields Double 3.5 and "True" is a
            ' type mismatch.
            Case VariantType.String : Return StrToDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                ' The constructor is given var.VarType, so a Currency sum stays Currency and a
                ' Decimal sum stays Decimal.
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date
                Dim date1 As Date = CDate(var.Value)
                ' Adding to a Date counts the number as days, so a Date plus 7 is a week later.
                Return date1.AddDays(num)
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        ' Same rules as the Byte overload, for a Short operand.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.String : Return StrToDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date
                Dim date1 As Date = CDate(var.Value)
                Return date1.AddDays(num)
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        ' Same rules for an Integer operand, so Short 5 + 3 here gives Integer 8.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.String : Return StrToDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date
                Dim date1 As Date = CDate(var.Value)
                Return date1.AddDays(num)
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        ' Same rules for a Long operand, where the integer cases widen to Long.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.String : Return StrToDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date
                Dim date1 As Date = CDate(var.Value)
                Return date1.AddDays(num)
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        ' Same rules for a Single operand; in the Currency/Decimal case the Single is converted
        ' with New Decimal, so the sum stays Decimal.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.String : Return StrToDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + New Decimal(num), var.VarType)
            Case VariantType.Date
                Dim date1 As Date = CDate(var.Value)
                Return date1.AddDays(num)
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        ' Same rules for a Double operand, including the New Decimal conversion for Currency and
        ' Decimal sums.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.String : Return StrToDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + New Decimal(num), var.VarType)
            Case VariantType.Date
                Dim date1 As Date = CDate(var.Value)
                Return date1.AddDays(num)
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        ' All numeric types and strings become Decimal through CDec and are tagged
        ' CurrencyVariantType; only a Decimal variant keeps the Decimal tag. Strings skip StrToDbl
        ' here.
        Select Case var.VarType
            Case VariantType.Null : Return var
            Case VariantType.Empty : Return num
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.String, VariantType.Boolean, VariantType.Byte, VariantType.Long
                Return New VB6Variant(CDec(var.Value) + num, CurrencyVariantType)
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, VariantType.Decimal)
            Case VariantType.Date
                ' A Date is turned into its number by CDbl6 before the Decimal sum, so the result
                ' is a plain Decimal, not a Date.
                Return New Decimal(VB6Methods.CDbl6(var.Value)) + num
            Case Else
                ' Object, Error, Userdefined, VB6.FixedLengthstring
                VB6Errors.TypeMismatch(Nothing)
        End Select
    End Operator

    Public Shared Operator +(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

#End Region

End Structure
