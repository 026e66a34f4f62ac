' Models a VB6 Variant as an immutable structure that pairs a boxed Value with a stored
' VariantType, and compares it VB6-style against every primitive type. The constructors sort
' incoming values into kinds: they recognise the Empty, Null and Missing sentinels from
' VB6VariantMethods, clone arrays, and store Empty as UserDefinedType with an empty-string Value,
' which the VarType property turns back into Empty. The CompareTo overloads propagate Null, treat
' Empty as zero or as an empty string, and widen integral operands to Double. Each returns the
' comparison sign wrapped in a new VB6Variant, and the VB6Variant overload dispatches on the other
' operand's VarType to the typed overloads. GetStringValue and GetNumericValue resolve object
' default members and raise VB6 errors for Null, arrays and user-defined types, while GetVarType,
' CombinedType and RaiseDivisionByZeroError hold the type-mapping, promotion and error rules.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Collections.Generic

Partial Public Structure VB6Variant
    Implements IEnumerable
    Implements IConvertible

    Public Shared ReadOnly Empty As VB6Variant

    Public Shared ReadOnly Null As VB6Variant

    Public Shared ReadOnly [Nothing] As VB6Variant

    ''' <summary>
    ''' Whether to treat Variant.vbCurrency variants as Decimals.
    ''' </summary>
    Public Shared TreatCurrencyAsDecimal As Boolean

    ''' <summary>
    ''' The underlying value of the Variant.
    ''' </summary>
    ''' <remarks>
    ''' Equivalent to calling <see cref="ToString"/>, except that this property will return 
    ''' <see cref="DBNull.Value"/> when the Variant contains Null.  An empty string is returned when 
    ''' the Variant contains Empty, as in VB6.
    ''' </remarks>
    ''' <seealso cref="VarType"/>
    Public ReadOnly Value As Object

    ''' <summary>
    ''' Raw stored type, with Empty stored as UserDefinedType with Value "". A default-initialized
    ''' instance has Type VariantType.Empty and Value Nothing, and VarType reports both forms as
    ''' Empty, so read VarType rather than Type for the VB6-facing type.
    ''' </summary>
    Friend ReadOnly Type As VariantType

    ''' <summary>
    ''' Creates a VB.NET Variant from a value.
    ''' </summary>
    Public Sub New(ByVal newValue As Object)
        ' A Nothing reference becomes an Object variant holding Nothing, which is VB6's Nothing
        ' and not Empty.
        If newValue Is Nothing Then
            Type = VariantType.Object
            Me.Value = Nothing
            Return
        End If

        ' A boxed VB6Variant is unwrapped first. It is a value type, so otherwise it would pass
        ' the IsValueType test below and be stored nested inside another variant.
        If TypeOf newValue Is VB6Variant Then
            Dim var As VB6Variant = DirectCast(newValue, VB6Variant)
            If var.IsArray Then
                ' Arrays are copied with Array.Clone, a shallow copy, so the new variant does not
                ' share element slots with the source, and the type is worked out again from the
                ' array's runtime type.
                Me.Value = DirectCast(var.Value, Array).Clone()
                Type = GetVarType(var.Value.GetType())
                Return
            ElseIf var.IsEmpty Then
                Type = VariantType.UserDefinedType
                Me.Value = ""
                Return
            Else
                Me.Value = var.Value
                ' Copies VarType rather than Type, so a default-initialized source also yields
                ' VariantType.Empty here.
                Type = var.VarType
                Return
            End If
        End If

        ' Fast path for strings and value types that are not one of the three sentinels; for
        ' example, a boxed Integer 5 becomes VariantType.Integer through GetVarType.
        If (TypeOf newValue Is String OrElse newValue.GetType().IsValueType) AndAlso _
           Not newValue.Equals(VB6VariantMethods.Empty6) AndAlso _
           Not newValue.Equals(VB6VariantMethods.Null6) AndAlso _
           Not newValue.Equals(VB6VariantMethods.Missing6) Then
            Type = GetVarType(newValue.GetType())
            Me.Value = newValue
            Return
        End If

        '  Special values.
        If VB6VariantMethods.IsEmpty6(newValue) Then
            Type = VariantType.UserDefinedType
            Me.Value = ""
        ElseIf VB6VariantMethods.IsNull6(newValue) Then
            Type = VariantType.Null
            Me.Value = newValue
        ElseIf VB6VariantMethods.IsMissing6(newValue) Then
            Type = VariantType.Error
            ' Missing is stored as an Error variant whose Value is a fixed marker string. The
            ' String constructor recognises the same marker, and because Missing shares the Error
            ' type, ToString must test IsMissing before IsError.
            Me.Value = "(Missing Value)" & ChrW(11) & ChrW(12)
        ElseIf VB6Methods.IsError6(newValue) Then
            Type = VariantType.Error
            Me.Value = newValue
        ElseIf TypeOf newValue Is Array Then
            '  Don't assign LBound information when copying a VB6 array.
            Type = GetVarType(newValue.GetType())
            Me.Value = DirectCast(newValue, Array).Clone()
        Else
            ' Any remaining reference is stored as-is, not copied, and GetVarType usually
            ' classifies it as Object.
            Type = GetVarType(newValue.GetType())
            Me.Value = newValue
        End If
    End Sub

    Friend Sub New(ByVal newValue As Object, ByVal newVarType As VariantType)
        ' Runs the classifying constructor and then overwrites its type with the caller's, so the
        ' Value keeps that constructor's treatment (clones, marker strings). Passing
        ' UserDefinedType with a Value of "" produces an Empty variant.
        Me.New(newValue)
        Me.Type = newVarType
    End Sub

    ''' <summary>
    ''' Creates a VB.NET Variant of an array.
    ''' </summary>
    ''' <param name="newValue">An array type.</param>
    Public Sub New(ByVal newValue As Array, ByVal ty As System.Type)
        ' Unlike the Object constructor, this stores the array without cloning, so later writes
        ' through the caller's reference show up in this variant.
        Me.Value = newValue
        ' ORs the Array flag onto the element type: ty = GetType(Integer) gives Array Or Integer.
        ' Passing an array type also works, because GetVarType already sets the flag and ORing it
        ' again changes nothing.
        Type = GetVarType(ty) Or VariantType.Array
    End Sub

    Private ReadOnly Property ExplicitlyCreated() As Boolean
        Get
            ' GetVarType never returns VariantType.Empty, and Empty values are stored as
            ' UserDefinedType. So only a default-initialized structure, or the internal
            ' constructor given VariantType.Empty, leaves Type at Empty.
            Return Not Type = VariantType.Empty
        End Get
    End Property

#Region "Type Constructors"
    ''' <summary>
    ''' Creates a VB6 String Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As String)
        ' A Nothing string becomes an empty String variant, not an Empty variant.
        If newValue Is Nothing Then
            Type = VariantType.String
            Me.Value = ""
        Else
            ' The Empty and Missing marker strings map back to their special variants, so the
            ' marker values survive a pass through this constructor.
            If ("(Empty Value)" & ChrW(11) & ChrW(12)).Equals(newValue) Then
                Type = VariantType.UserDefinedType
                Me.Value = ""
            ElseIf ("(Missing Value)" & ChrW(11) & ChrW(12)).Equals(newValue) Then
                Type = VariantType.Error
                Me.Value = "(Missing Value)" & ChrW(11) & ChrW(12)
            Else
                Type = VariantType.String
                Me.Value = newValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a VB6 Boolean Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Boolean)
        Type = VariantType.Boolean
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Byte Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Byte)
        Type = VariantType.Byte
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Char Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Char)
        Type = VariantType.Char
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Short Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Short)
        Type = VariantType.Short
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Integer Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Integer)
        Type = VariantType.Integer
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Long Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Long)
        Type = VariantType.Long
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Single Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Single)
        Type = VariantType.Single
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Decimal Variant (used for VB6 Currency).
    ''' </summary>
    Private Sub New(ByVal newValue As Decimal)
        ' This always stores VariantType.Decimal, whereas GetVarType maps Decimal to Currency
        ' unless TreatCurrencyAsDecimal is set.
        Type = VariantType.Decimal
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Double Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Double)
        Type = VariantType.Double
        Me.Value = newValue
    End Sub

    ''' <summary>
    ''' Creates a VB6 Date Variant.
    ''' </summary>
    Private Sub New(ByVal newValue As Date)
        Type = VariantType.Date
        Me.Value = newValue
    End Sub
#End Region

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Any IEnumerable value is enumerated directly, including arrays and strings; a string
        ' yields its characters.
        Dim enumerable As IEnumerable = TryCast(Value, IEnumerable)
        If enumerable IsNot Nothing Then
            Return enumerable.GetEnumerator()
        End If
        ' Values that cannot be enumerated raise Object required when the value is Nothing or not
        ' an object, and error 438 when it is an object without enumeration.
        If Value Is Nothing OrElse Not VB6VariantMethods.IsObject6(Value) Then
            VB6Errors.ObjectRequired(Nothing)
        Else
            Err.Raise(438)
        End If
        Return Nothing
    End Function

#Region "Comparisons"

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Boolean) As VB6Variant
        ' Boolean and the integral overloads widen to Double and reuse the Double overload;
        ' CDbl(True) is -1, so True compares as -1.
        Return CompareTo(CDbl(num))
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Byte) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Short) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Integer) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Long) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Single) As VB6Variant
        ' Each typed overload returns the sign from the .NET CompareTo wrapped in a VB6Variant.
        ' The result is negative when this variant is smaller, zero when equal and positive when
        ' larger, and a Null variant is returned unchanged.
        Select Case VarType
            Case VariantType.Null
                Return Me
            Case VariantType.Empty
                Dim zero As Single = 0.0F
                Return (CType(zero.CompareTo(num), VB6Variant))
            Case VariantType.String
                ' An empty string ranks above every number, so "" compared with 0 gives 1.
                If Value Is Nothing OrElse Value.ToString().Length = 0 Then
                    Return (CType(1, VB6Variant))
                ElseIf IsNumeric Then
                    Dim dValue As Double = VB6Methods.CDbl6(Value)
                    Return (CType(dValue.CompareTo(CDbl(num)), VB6Variant))
                Else
                    ' Text that is not numeric is compared with the number's text; "abc" against 5
                    ' compares "abc" with "5".
                    Return (CType(Value.ToString().CompareTo(num.ToString()), VB6Variant))
                End If
            Case VariantType.Single
                Dim sValue As Single = CSng(Value)
                Return (CType(sValue.CompareTo(num), VB6Variant))
            Case VariantType.Double, VariantType.Date
                Dim nVal As Double = VB6Methods.CDbl6(Value)
                ' Double and Date values are narrowed to Single when they are in range, so both
                ' sides compare at Single precision. A Double 0.1 against 0.1F gives 0, because
                ' CSng(0.1) equals 0.1F.
                If CanConvertToSingle(nVal) Then
                    Return (CType(CSng(nVal).CompareTo(num), VB6Variant))
                Else
                    Return (CType(nVal.CompareTo(CDbl(num)), VB6Variant))
                End If
            Case VariantType.Currency, VariantType.Decimal
                ' Currency and Decimal values are compared as Double, so any digits beyond Double
                ' precision take no part.
                Dim nVal As Double = CDbl(Value)
                Return (CType(nVal.CompareTo(CDbl(num)), VB6Variant))
            Case VariantType.Object
                ' Error, but try to convert to number.
                Dim nVal As Double = VB6Methods.CDbl6(GetNumericValue())
                Return (CType(nVal.CompareTo(CDbl(num)), VB6Variant))
            Case Else
                Dim nVal As Double = VB6Methods.CDbl6(Value)
                Return (CType(nVal.CompareTo(CDbl(num)), VB6Variant))
        End Select
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Double) As VB6Variant
        Select Case VarType
            Case VariantType.Null
                Return Me
            Case VariantType.Empty
                Return (CType(CDbl(0.0).CompareTo(num), VB6Variant))
            Case VariantType.String
                If Value Is Nothing OrElse Value.ToString().Length = 0 Then
                    Return (CType(1, VB6Variant))
                ElseIf IsNumeric Then
                    Dim nVal As Double = VB6Methods.CDbl6(Value)
                    Return (CType(nVal.CompareTo(num), VB6Variant))
                Else
                    Return (CType(Value.ToString().CompareTo(num.ToString()), VB6Variant))
                End If
            Case VariantType.Single
                ' When num fits in Single it is narrowed to the variant's precision: Single 0.1F
                ' against 0.1 gives 0, even though CDbl(0.1F) differs from 0.1. Values out of
                ' range, such as 1E+300, compare at Double precision instead.
                If CanConvertToSingle(num) Then
                    Dim sValue As Single = CSng(Value)
                    Return (CType(sValue.CompareTo(CSng(num)), VB6Variant))
                Else
                    Dim sValue As Single = CSng(Value)
                    Return (CType(CDbl(sValue).CompareTo(num), VB6Variant))
                End If
            Case VariantType.Double
                Dim nValue As Double = CDbl(Value)
                Return (CType(nValue.CompareTo(num), VB6Variant))
            Case VariantType.Date
                ' Dates compare through their numeric value from CDbl6.
                Dim nValue As Double = VB6Methods.CDbl6(Value)
                Return (CType(nValue.CompareTo(num), VB6Variant))
            Case VariantType.Currency, VariantType.Decimal
                ' Within Decimal range, num is converted to Decimal for an exact comparison.
                ' Beyond it, for example 1E+30, CDec would overflow, so the variant is widened to
                ' Double instead.
                If CanConvertToDecimal(num) Then
                    Dim nValue As Decimal = CDec(Value)
                    Return (CType(nValue.CompareTo(CDec(num)), VB6Variant))
                Else
                    Dim nValue As Decimal = CDec(Value)
                    Return (CType(CDbl(nValue).CompareTo(num), VB6Variant))
                End If
            Case VariantType.Object
                ' Error, but try to convert to number.
                Dim d As Double = VB6Methods.CDbl6(GetNumericValue())
                Return (CType(d.CompareTo(num), VB6Variant))
            Case Else
                Dim nVal As Double = VB6Methods.CDbl6(Value)
                Return (CType(nVal.CompareTo(num), VB6Variant))
        End Select
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Decimal) As VB6Variant
        Select Case VarType
            Case VariantType.Null
                Return Me
            Case VariantType.Empty
                Dim d As Decimal = Decimal.Zero
                Return (CType(d.CompareTo(num), VB6Variant))
            Case VariantType.String
                If Value Is Nothing OrElse Value.ToString().Length = 0 Then
                    Return (CType(1, VB6Variant))
                ElseIf IsNumeric Then
                    Dim nVal As Decimal = CDec(Value)
                    Return (CType(nVal.CompareTo(num), VB6Variant))
                Else
                    Return (CType(Value.ToString().CompareTo(num.ToString()), VB6Variant))
                End If
            Case VariantType.Single
                ' A Single variant is widened to Double and compared with num widened the same
                ' way.
                Dim nValue As Double = CDbl(Value)
                Return (CType(nValue.CompareTo(CDbl(num)), VB6Variant))
            Case VariantType.Double, VariantType.Date
                Dim nVal As Double = VB6Methods.CDbl6(Value)
                ' Same rule as the Double overload: Double and Date values in Decimal range
                ' compare as Decimal, and larger ones compare as Double.
                If CanConvertToDecimal(nVal) Then
                    Return (CType(CDec(nVal).CompareTo(num), VB6Variant))
                Else
                    Return (CType(nVal.CompareTo(CDbl(num)), VB6Variant))
                End If
            Case VariantType.Object
                ' An Object variant is reduced to its default member's numeric value before the
                ' Decimal comparison.
                Dim nVal As Decimal = CDec(GetNumericValue())
                Return (CType(nVal.CompareTo(num), VB6Variant))
            Case Else
                Dim nValue As Decimal = CDec(Value)
                Return (CType(nValue.CompareTo(num), VB6Variant))
        End Select
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Date) As VB6Variant
        Select Case VarType
            Case VariantType.Null
                Return Me
            Case VariantType.Empty
                Dim d As Date = CType(Me, Date)
                Return (CType(d.CompareTo(num), VB6Variant))
            Case VariantType.String
                If Value Is Nothing OrElse Value.ToString().Length = 0 Then
                    Return (CType(1, VB6Variant))
                ElseIf IsNumeric Then
                    Dim nValue As Double = VB6Methods.CDbl6(Value)
                    Return (CType(nValue.CompareTo(VB6Methods.CDbl6(num)), VB6Variant))
                ElseIf VB6Methods.IsDate6(Value) Then
                    Dim d As Date = VB6Methods.CDate6(Value)
                    Return (CType(d.CompareTo(num), VB6Variant))
                Else
                    Return (CType(Value.ToString().CompareTo(num.ToString()), VB6Variant))
                End If
            Case VariantType.Object
                Dim nValue As Double = VB6Methods.CDbl6(GetNumericValue())
                Return (CType(nValue.CompareTo(VB6Methods.CDbl6(num)), VB6Variant))
            Case Else
                ' The remaining types compare numerically against the date's numeric value from
                ' CDbl6.
                Dim nValue As Double = VB6Methods.CDbl6(Value)
                Return (CType(nValue.CompareTo(VB6Methods.CDbl6(num)), VB6Variant))
        End Select
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As String) As VB6Variant
        Select Case VarType
            Case VariantType.Null
                Return Me
            Case VariantType.Empty
                Dim emptyText As String = ""
                ' Empty compares as "" against num. String.CompareTo is culture-sensitive, and any
                ' string ranks above Nothing, so a Nothing num gives 1.
                Return (CType(emptyText.CompareTo(num), VB6Variant))
            Case VariantType.String
                Dim s As String = GetStringValue()
                Return (CType(s.CompareTo(num), VB6Variant))
            Case Else
                ' Every non-Null, non-Empty type is first rendered by GetStringValue, so arrays
                ' and user-defined types raise Type mismatch and Dates are formatted with CStr.
                Dim s As String = GetStringValue()
                Return (CType(s.CompareTo(num), VB6Variant))
        End Select
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal num As Char) As VB6Variant
        Return CompareTo(CStr(num))
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal var As VB6Variant) As VB6Variant
        ' Null on either side wins, with the left side checked first, so comparing Null with
        ' anything returns a Null variant.
        If IsNull Then Return Me
        If var.IsNull Then Return var
        ' Moves an Object operand to the right: the comparison runs from the other side and its
        ' sign is flipped, so the Object branch below serves both orders.
        If VarType = VariantType.Object AndAlso var.VarType <> VariantType.Object Then
            Return -var.CompareTo(Me)
        End If

        Select Case var.VarType
            Case VariantType.Empty
                ' Empty against Empty is equal; otherwise Empty acts as "" for String and Char and
                ' as 0.0 for every other type.
                If IsEmpty Then Return CType(0, VB6Variant)
                If VarType = VariantType.String OrElse VarType = VariantType.Char Then
                    Return CompareTo("")
                Else
                    Return CompareTo(0.0)
                End If
            Case VariantType.String, VariantType.Char
                Return CompareTo(VB6Methods.CStr6(var.Value))
            ' Integral, Boolean and Double operands all go through the Double overload.
            Case VariantType.Short, VariantType.Integer, VariantType.Double, VariantType.Boolean, VariantType.Byte, VariantType.Long
                Return CompareTo(VB6Methods.CDbl6(var.Value))
            Case VariantType.Single
                Return CompareTo(CSng(var.Value))
            Case VariantType.Currency, VariantType.Decimal
                Return CompareTo(CDec(var.Value))

            Case VariantType.Date
                Return CompareTo(CDate(var.Value))
            Case VariantType.Object
                ' Handle:
                '  - objects that implement IComparable.
                '  - objects with default members that return a value that can be converted to a 
                '    number
                '  - Nothing
                Select Case VarType
                    Case VariantType.Empty
                        ' This side is Empty, so the object is reduced to its default member.
                        ' Nothing, an empty string or a numeric zero counts as equal (0), and any
                        ' other plain value ranks above Empty (-1). A default member that is still
                        ' an object falls through to Type mismatch.
                        Dim obj As Object = VB6SpecialMethods.GetDefaultMember6(var.Value)

                        If VB6VariantMethods.IsEmpty6(var) OrElse obj Is Nothing OrElse "".Equals(obj) OrElse (VB6Methods.IsNumeric6(obj) AndAlso VB6Methods.CDbl6(obj) = 0.0) Then
                            Return CType(0, VB6Variant)
                        ElseIf Not VB6VariantMethods.IsObject6(obj) Then
                            Return CType(-1, VB6Variant)
                        End If
                    Case VariantType.String, VariantType.Char
                        ' Other left types compare against the object's default member, read as
                        ' text or as a number to match this side's type.
                        Return CompareTo(VB6Methods.CStr6(var.GetStringValue()))
                    Case VariantType.Single
                        Return CompareTo(CSng(var.GetNumericValue()))
                    Case VariantType.Double, VariantType.Boolean, VariantType.Byte, VariantType.Long, VariantType.Date, VariantType.Short, VariantType.Integer
                        Return CompareTo(VB6Methods.CDbl6(var.GetNumericValue()))
                    Case VariantType.Currency, VariantType.Decimal
                        Return CompareTo(CDec(var.GetNumericValue()))
                    Case VariantType.Object
                        Dim other As IComparable = TryCast(Me.Value, IComparable)
                        If other IsNot Nothing Then
                            ' This needs this variant's value to implement IComparable, and it
                            ' receives var.Value. Without
                            ' IComparable, execution reaches the Type mismatch below.
                            Return CType(other.CompareTo(var.Value), VB6Variant)
                        End If
                End Select
        End Select

        ' Every pairing not returned above ends in Type mismatch, such as Error, array or
        ' user-defined type operands, or two objects whose left value lacks IComparable.
        VB6Errors.TypeMismatch(Nothing)
    End Function

    ''' <summary>
    ''' Compare two Variants.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As VB6Variant
        Dim vSource As New VB6Variant()
        ' A boxed VB6Variant takes the Variant overload. Otherwise TryCastToVB6Variant has already
        ' replaced obj with its default member; a Nothing obj raises a null reference error there.
        If TryCastToVB6Variant(obj, vSource) Then
            Return CompareTo(vSource)
        End If

        If Me.IsNull Then Return Me

        ' After the Null check, strings and chars compare as text and everything else goes through
        ' CDbl6 and the Double overload; a boxed Integer 3 compares as 3.0.
        If TypeOf obj Is String OrElse TypeOf obj Is Char Then Return CompareTo(CStr(obj)) Else Return CompareTo(VB6Methods.CDbl6(obj))
    End Function

#End Region

    Friend Shared Function GetVarType(ByVal ty As System.Type) As VariantType

        ' Enums are reduced to their underlying integral type first, so an Integer-based enum
        ' reports VariantType.Integer.
        If ty.IsEnum Then
            ty = System.Enum.GetUnderlyingType(ty)
        End If

        If ty.IsArray Then
            ' Array types recurse on the element type and OR in the Array flag, so String() gives
            ' Array Or String. A jagged Integer()() gives the same flags as Integer(), because
            ' ORing the flag twice changes nothing.
            Return VariantType.Array Or GetVarType(ty.GetElementType())
        ElseIf ty Is GetType(Boolean) Then
            Return VariantType.Boolean
        ElseIf ty Is GetType(Byte) Then
            Return VariantType.Byte
        ElseIf ty Is GetType(Char) Then
            Return VariantType.Char
        ElseIf ty Is GetType(Short) Then
            Return VariantType.Short
        ElseIf ty Is GetType(Integer) Then
            Return VariantType.Integer
        ElseIf ty Is GetType(Long) Then
            Return VariantType.Long
        ElseIf ty Is GetType(Single) Then
            Return VariantType.Single
        ElseIf ty Is GetType(Double) Then
            Return VariantType.Double
        ElseIf ty Is GetType(Decimal) Then
            ' Decimal maps to Currency unless TreatCurrencyAsDecimal is set when this runs. The
            ' result is stored in Type, so changing the flag later does not retype existing
            ' variants.
            Return CurrencyVariantType
        ElseIf ty Is GetType(String) Then
            Return VariantType.String
        ElseIf ty Is GetType(Date) Then
            Return VariantType.Date
        ElseIf GetType(Exception).IsAssignableFrom(ty) Then
            Return VariantType.Error
        ElseIf ty Is GetType(DBNull) Then
            Return VariantType.Null
        ElseIf ty Is GetType(VB6Variant) Then
            Return VariantType.Variant
        ElseIf ty.IsValueType Then
            Return VariantType.UserDefinedType
        Else
            Return VariantType.Object
        End If
    End Function

    ''' <summary>
    ''' IsInteger and IsDouble parse with TryParse under the current culture's number format; the
    ''' Object overloads first pass the value through Functions.FixNullString.
    ''' </summary>
    Private Shared Function IsInteger(ByVal text As String) As Boolean
        Dim tmp As String = text
        Dim num As Integer = 0
        Return Integer.TryParse(tmp, num)
    End Function

    Private Shared Function IsDouble(ByVal text As String) As Boolean
        Dim tmp As String = text
        Dim num As Double = 0
        Return Double.TryParse(tmp, num)
    End Function

    Private Shared Function IsInteger(ByVal obj As Object) As Boolean
        Return IsInteger(Functions.FixNullString(obj))
    End Function

    Private Shared Function IsDouble(ByVal obj As Object) As Boolean
        Return IsDouble(Functions.FixNullString(obj))
    End Function

    ''' <summary>
    ''' Get the default member of the object.
    ''' </summary>
    ''' <param name="obj">The object to check; may be reassigned.</param>
    ''' <returns>True if the object is Null.</returns>
    Private Shared Function CheckIsNull(ByRef obj As Object) As Boolean
        ' Nothing raises Invalid use of Null, and a Null variant returns True with obj left as the
        ' variant. Any other variant is unwrapped to its Value and then replaced by its default
        ' member, which the caller keeps through the ByRef obj.
        If obj Is Nothing Then VB6Errors.InvalidUseOfNull(Nothing)
        If TypeOf obj Is VB6Variant Then
            With CType(obj, VB6Variant)
                If .IsNull Then Return True
                obj = .Value
            End With
        End If
        obj = VB6SpecialMethods.GetDefaultMember6(obj)
        Return False
    End Function

    Private Shared Function TryCastToVB6Variant(ByRef obj As Object, ByRef var As VB6Variant) As Boolean
        ' Nothing raises a null reference error. A VB6Variant is copied into var and True is
        ' returned; anything else is replaced in place by its default member and False is
        ' returned.
        If obj Is Nothing Then VB6Errors.NullReference(Nothing)
        If TypeOf obj Is VB6Variant Then
            var = CType(obj, VB6Variant)
            Return True
        End If
        obj = VB6SpecialMethods.GetDefaultMember6(obj)
        Return False
    End Function


    Private Function GetStringValue() As String
        Dim new_value As Object = Value

        ' Dates use CStr, and an Object is reduced to its default member. Arrays, DataObject and
        ' user-defined types raise Type mismatch.
        Select Case VarType
            Case VariantType.Empty
                new_value = ""
            Case VariantType.Null
                VB6Errors.InvalidUseOfNull(Nothing)
            Case VariantType.Object
                new_value = VB6SpecialMethods.GetDefaultMember6(new_value)
            Case VariantType.Date
                new_value = CStr(new_value)
            Case Else
                ' Guid is tested first because GetVarType files it under UserDefinedType, which
                ' would otherwise raise Type mismatch; it prints in braced "B" format.
                If TypeOf Value Is Guid Then
                    new_value = CType(new_value, Guid).ToString("B")
                ElseIf (VarType And VariantType.Array) <> VariantType.Empty OrElse _
                 VarType = VariantType.DataObject OrElse _
                 VarType = VariantType.UserDefinedType Then
                    VB6Errors.TypeMismatch(Nothing)
                End If
        End Select
        ' A Nothing value, such as a Nothing object or a default member that returns Nothing,
        ' becomes "".
        If new_value Is Nothing Then
            new_value = ""
        End If
        Return new_value.ToString()
    End Function

    Private Function GetNumericValue() As Double
        Dim new_value As Object = Value

        ' Empty and a Nothing result become 0. The final CDbl uses VB conversion, so numeric
        ' strings and Booleans convert (True gives -1), while text that is not numeric throws
        ' there.
        Select Case VarType
            Case VariantType.Empty
                new_value = 0
            Case VariantType.Null
                VB6Errors.InvalidUseOfNull(Nothing)
            Case VariantType.Object
                new_value = VB6SpecialMethods.GetDefaultMember6(new_value)
            Case Else
                If (VarType And VariantType.Array) <> VariantType.Empty OrElse _
                 VarType = VariantType.DataObject OrElse _
                 VarType = VariantType.UserDefinedType Then
                    VB6Errors.TypeMismatch(Nothing)
                End If
        End Select
        If new_value Is Nothing Then
            new_value = 0
        End If
        Return CDbl(new_value)
    End Function

    Private Function IsDecimal() As Boolean
        Select Case VarType
            Case VariantType.Currency, VariantType.Decimal
                Return True
        End Select
        Return False
    End Function

    Private Shared ReadOnly Property CurrencyVariantType() As VariantType
        Get
            If TreatCurrencyAsDecimal Then
                Return VariantType.Decimal
            Else
                Return VariantType.Currency
            End If
        End Get
    End Property

    ''' <summary>
    ''' Determine combined type; for types like Error and Object, just return the left type.
    ''' </summary>
    Private Function CombinedType(ByVal var As VB6Variant) As VariantType
        ' Promotion order: a shared type is kept, Decimal beats everything, then Double, and
        ' String paired with Single widens to Double. Any other mix keeps the left side's type, so
        ' Integer with Long gives Integer and Currency with Integer gives Currency.
        Dim tyLeft As VariantType = VarType
        Dim tyRight As VariantType = var.VarType
        If tyLeft = tyRight Then Return tyLeft
        If tyLeft = VariantType.Decimal OrElse tyRight = VariantType.Decimal Then Return VariantType.Decimal
        If tyLeft = VariantType.Double OrElse tyRight = VariantType.Double Then Return VariantType.Double
        If (Type = VariantType.String AndAlso var.Type = VariantType.Single) OrElse
           (Type = VariantType.Single AndAlso var.Type = VariantType.String) Then
            Return VariantType.Double
        End If

        ' Returns the raw Type rather than VarType, so an Empty left side yields UserDefinedType
        ' here.
        Return Type
    End Function

    Private Shared Sub RaiseDivisionByZeroError(ByVal numerator As VB6Variant, ByVal denominator As VB6Variant)
        ' A Decimal on either side always reports division by zero. Otherwise a non-zero,
        ' non-Empty numerator, as in 5/0, reports division by zero, while 0/0 or Empty/0 reports
        ' overflow.
        If numerator.VarType = VariantType.Decimal OrElse denominator.VarType = VariantType.Decimal Then
            VB6Errors.DivisionByZero(Nothing)
        ElseIf numerator.VarType <> VariantType.Empty AndAlso VB6Methods.CDbl6(numerator.Value) <> 0 Then
            VB6Errors.DivisionByZero(Nothing)
        Else
            VB6Errors.Overflow(Nothing)
        End If
    End Sub

    Private Shared Function CanConvertToSingle(ByVal num As Double) As Boolean
        ' NaN fails both comparisons and so counts as not convertible; positive and negative
        ' infinity also fail.
        Return num >= Single.MinValue AndAlso num <= Single.MaxValue
    End Function

    Private Shared Function CanConvertToDecimal(ByVal num As Double) As Boolean
        ' The bounds are Decimal's range written as Double; values outside them would overflow
        ' CDec.
        Return num >= -7.922816251426434E+28 AndAlso num <= 7.922816251426434E+28
    End Function

    ''' <summary>
    ''' A string representation of the Variant with the same functionality as the VB6 Str$(vValue) 
    ''' (Or implicit cast to string in VB4+).
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim ty As VariantType = VarType
        ' Empty and a Nothing value both print as "", and Null prints as the word Null.
        If ty = VariantType.Empty OrElse Value Is Nothing Then
            Return ""
        End If
        If ty = VariantType.Null Then
            Return "Null"
        End If
        ' Missing is tested before IsError because missing variants are also stored with the Error
        ' type; they print the fixed text Error 448.
        If IsMissing Then
            Return "Error 448"
        ElseIf IsError Then
            Return "Error " & GetStringValue()
        ElseIf (ty And VariantType.Array) <> VariantType.Empty Then
            ' Arrays have no string form and raise Type mismatch.
            VB6Errors.TypeMismatch(Nothing)
        Else
            Return GetStringValue()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Get the VB6-compatible VariantType of the variant; Empty will be returned wrapped in a 
    ''' UserDefinedType.
    ''' </summary>
    ''' <seealso cref="Value"/>
    Friend ReadOnly Property VarType() As VariantType
        Get
            ' Turns the stored encoding back into Empty: UserDefinedType with Value "" reports
            ' Empty, and a default-initialized instance already has Type Empty.
            If Type = VariantType.UserDefinedType AndAlso "".Equals(Value) Then
                Return VariantType.Empty
            Else
                Return Type
            End If
        End Get
    End Property

#Region "IVariant Members"

    Friend ReadOnly Property IsNumeric() As Boolean
        Get
            ' Boolean counts as numeric, but Date, Char and Object do not. Strings are numeric
            ' only when Double.TryParse accepts them under the current culture, so " 12 " is
            ' numeric and "" is not.
            Select Case VarType
                Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Boolean, VariantType.Decimal, VariantType.Byte, VariantType.Long
                    Return True
                Case VariantType.String
                    Dim tmp As String = CStr(Value)
                    Dim num As Double = 0
                    Return Double.TryParse(tmp, num)
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Friend ReadOnly Property IsArray() As Boolean
        Get
            ' Tests only the Array flag bit, so an array of any element type counts.
            Return (VarType And VariantType.Array) <> VariantType.Empty
        End Get
    End Property

    Friend ReadOnly Property IsEmpty() As Boolean
        Get
            Return VarType = VariantType.Empty
        End Get
    End Property

    Friend ReadOnly Property IsNull() As Boolean
        Get
            ' Also true when the Value is DBNull even though the stored type says otherwise, for
            ' example after the internal constructor overrides the type.
            Return VarType = VariantType.Null OrElse TypeOf Value Is DBNull
        End Get
    End Property

    Friend ReadOnly Property IsError() As Boolean
        Get
            Return VarType = VariantType.Error
        End Get
    End Property

#End Region
End Structure
