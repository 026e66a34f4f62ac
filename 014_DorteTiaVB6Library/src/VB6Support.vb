Imports System.Drawing
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

''' =========================================================================================
''' <summary>
''' A module containing supporting methods used by converted code.
''' </summary>
''' =========================================================================================
Public Module VB6Support

    ''' <summary>
    ''' The VarType value of the ADODB adDBFileTime data type.
    ''' </summary>
    Public Const ADODB_DataTypeEnum_adDBFileTime As Short = 135

    ''' <summary>
    ''' The date that corresponds to an Empty value.
    ''' </summary>
    Public Const EmptyDate6 As Date = #12/30/1899#

    ''' <summary>
    ''' The lowest date accepted by a DTPicker control.
    ''' </summary>
    Public Const VB6DTPicker_MinDate As Date = #1/1/1753#

    ''' <summary>
    ''' The highest date accepted by a DTPicker control.
    ''' </summary>
    Public Const VB6DTPicker_MaxDate As Date = #12/31/9998#

    ' ======================================================================================
    '
    '   SUPPORT METHODS
    '
    ' ======================================================================================

    ''' =========================================================================================
    ''' <summary>
    ''' Checks whether the assembly was originally compiled under VB6.
    ''' </summary>
    ''' <returns>Always False under VB2005.</returns>
    ''' <remarks>This method is not available in VB6.</remarks>
    ''' =========================================================================================
    Public Function IsRunningVB6() As Boolean
        Return False
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Checks for null strings and replaces them with empty strings.
    ''' </summary>
    ''' <param name="value">The value to be converted.</param>
    ''' <returns>Returns an empty string if value is null, value otherwise.</returns>
    ''' =========================================================================================
    Public Function FixNullString6(ByVal value As String) As String
        If value Is Nothing Then value = ""
        Return value
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Checks for null strings and replaces them with empty strings.
    ''' </summary>
    ''' <param name="array">An array of Strings.</param>
    ''' <returns>Array that replaces null strings with empty strings.</returns>
    ''' =========================================================================================
    Public Function FixNullStringArray6(ByVal array() As String) As String()
        ' The array is changed in place and the same instance is returned. Nothing is returned
        ' unchanged.
        If array IsNot Nothing Then
            Dim i As Integer
            For i = 0 To array.Length - 1
                If array(i) Is Nothing Then array(i) = ""
            Next
        End If
        Return array
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Checks for Empty and Null values and replaces them with empty strings.
    ''' </summary>
    ''' <param name="value">The value to be converted.</param>
    ''' <returns>A string.</returns>
    ''' <remarks>Utilizes the <see cref="VB6VariantMethods.IsEmpty6" /> and 
    ''' <see cref="VB6VariantMethods.IsNull6" /> to verify the value of value passed in.</remarks>
    ''' =========================================================================================
    Public Function FixNullValue6(ByVal value As Object) As Object
        ' Nothing, Null and Empty all become "". Every other value is returned with its own
        ' type.
        If value Is Nothing OrElse VB6VariantMethods.IsNull6(value) OrElse VB6VariantMethods.IsEmpty6(value) Then
            Return ""
        Else
            Return value
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Checks for null strings, accounts for NULL terminated data from foreign functions 
    ''' and converts value to empty string.
    ''' </summary>
    ''' <param name="value">The value to be converted.</param>
    ''' <returns>Returns an empty String, or value minus any chars following the first NULL
    ''' character in value.</returns>
    ''' =========================================================================================
    Public Function FixNullString0(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        Else
            ' The text is cut at the first NUL, as is done for buffers filled by foreign
            ' functions. Example: "abc" & ChrW(0) & "xyz" gives "abc". A string without a NUL
            ' is returned whole.
            Dim zPos As Integer = value.IndexOf(ChrW(0))
            If zPos >= 0 Then value = value.Remove(zPos)
            Return value
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Checks for null strings, accounts for NULL terminated data from foreign functions 
    ''' and converts value to empty string. This method also accounts for byte arrays.
    ''' </summary>
    ''' <param name="value">Any object.</param>
    ''' <returns>Returns converted string.</returns>
    ''' =========================================================================================
    Public Function FixNullString0(ByVal value As Object) As String
        ' Variant wrappers are unwrapped before the type tests, so a wrapped byte array or a
        ' wrapped Nothing is still recognized.
        value = VB6VariantMethods.GetVB6VariantValue(value)
        Dim bytes As Byte() = TryCast(value, Byte())
        ' Byte arrays are decoded as two-byte characters and are not cut at a NUL, unlike
        ' strings.
        If bytes IsNot Nothing Then Return ByteArrayToString6(bytes)
        If value Is Nothing Then Return ""
        Return FixNullString0(value.ToString())
    End Function


    ' *** Date functions

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the Date value to double.
    ''' </summary>
    ''' <param name="value">The value to be converted to double.</param>
    ''' <returns>Returns an OLE Automation compatible date expression of type Double.</returns>
    ''' =========================================================================================
    Public Function DateToDouble6(ByVal value As Date) As Double
        ' OLE Automation dates count days from EmptyDate6, with the time of day as the
        ' fraction. Example: noon on 31 Dec 1899 is 1.5.
        Return value.ToOADate
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the Date value to double.
    ''' </summary>
    ''' <param name="value">The value to be converted to double.</param>
    ''' <returns>Returns an OLE Automation compatible date expression of type Double.</returns>
    ''' =========================================================================================
    Public Function DateToDouble6(ByVal value As Object) As Double
        Return DateToDouble6(CDate(value))
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the Double value to Date.
    ''' </summary>
    ''' <param name="value">The value to be converted to Date.</param>
    ''' <returns>Returns a Date.</returns>
    ''' =========================================================================================
    Public Function DoubleToDate6(ByVal value As Double) As Date
        ' For negative values the fraction still counts time forward within the day. Example:
        ' -1.25 is 29 Dec 1899 at 06:00. Values outside the range of Date throw
        ' ArgumentException.
        Return Date.FromOADate(value)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the Double value to Date.
    ''' </summary>
    ''' <param name="value">The value to be converted to Date.</param>
    ''' <returns>Returns a Date.</returns>
    ''' =========================================================================================
    Public Function DoubleToDate6(ByVal value As Object) As Date
        Return DoubleToDate6(CDbl(value))
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Raises an error when num2 equals zero, otherwise divides num1 by num2.
    ''' </summary>
    ''' <param name="num1">The dividend.</param>
    ''' <param name="num2">The divisor.</param>
    ''' <returns>A Double</returns>
    ''' =========================================================================================
    Public Function Div6(ByVal num1 As Double, ByVal num2 As Double) As Double
        ' Only an exact zero divisor raises, so a zero divisor never yields the NaN or
        ' Infinity that plain Double division would return.
        If num2 = 0 Then
            If num1 = 0 Then
                Err.Raise(6) ' Overflow, e.g. Div6(0,0)
            Else
                Err.Raise(11) ' Division by zero: Div6(x,0)
            End If
        End If
        ' Reached only with a nonzero divisor, because Err.Raise throws.
        Return num1 / num2
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Raises an error when num2 equals zero, otherwise divides num1 by num2.
    ''' </summary>
    ''' <param name="num1">The dividend.</param>
    ''' <param name="num2">The divisor.</param>
    ''' <returns>A Double</returns>
    ''' =========================================================================================
    Public Function Div6(ByVal num1 As Object, ByVal num2 As Object) As Double
        Dim d1 As Double, d2 As Double
        Try
            d1 = CDbl(num1)
            d2 = CDbl(num2)
        Catch ex As Exception
            VB6Errors.TypeMismatch(Nothing)
            ' Reached only if VB6Errors.TypeMismatch returns instead of throwing.
            Return 0
        End Try
        Return Div6(d1, d2)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Retrieves the day of the week.
    ''' </summary>
    ''' <param name="dateValue">The date.</param>
    ''' <param name="firstDayOfWeek">If omitted, the first day of the week is Sunday.</param>
    ''' <returns>Returns the day of the Date specified by dateValue where 1 is the first
    ''' day of the week.</returns>
    ''' <remarks>Uses <see cref="Microsoft.VisualBasic.DateAndTime.Weekday" />.</remarks>
    ''' =========================================================================================
    Public Function Weekday6(ByVal dateValue As Date, _
       Optional ByVal firstDayOfWeek As Integer = 1) As Short
        ' The first-day value maps to FirstDayOfWeek, where 1 is Sunday and 0 uses the system
        ' setting. The result is 1 to 7, counted from that day. Example: a Monday gives 2 with
        ' the default and 1 with firstDayOfWeek 2.
        Return CShort(Weekday(dateValue, CType(firstDayOfWeek, FirstDayOfWeek)))
    End Function

    ' *** Byte array/string conversion

    ''' ================================================================================
    ''' <summary>
    ''' Converts a value to a <c>Byte</c> array.
    ''' </summary>
    ''' <param name="value">The value to be converted</param>
    ''' <returns>Returns a <c>Byte</c> array</returns>
    ''' <remarks>
    ''' If <paramref name="value"/> is a <c>Byte</c> array, it is returned as it is.
    ''' If <paramref name="value"/> is <c>Nothing</c>, this method returns
    ''' <c>Nothing</c>. Otherwise, it invokes
    ''' <see cref="StringToByteArray6(System.String)"/> with the value
    ''' of the object's <c>ToString</c> method.
    ''' </remarks>
    ''' ================================================================================
    Public Function StringToByteArray6(ByVal value As Object) As Byte()
        ' A byte array comes back as the same instance, not a copy.
        Dim bytes As Byte() = TryCast(value, Byte())
        If bytes IsNot Nothing Then Return bytes
        ' Nothing stays Nothing instead of becoming an empty array.
        If value Is Nothing Then Return Nothing
        Return StringToByteArray6(value.ToString())
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a string to a byte array.
    ''' </summary>
    ''' <param name="text">The string to be converted</param>
    ''' <returns>Returns the converted byte array</returns>
    ''' =========================================================================================
    Public Function StringToByteArray6(ByVal text As String) As Byte()
        ' Two bytes per character, low byte first, the UTF-16LE layout. An empty string gives
        ' an empty array, and text must not be Nothing. Example: "A" becomes {&H41, 0}.
        Dim bytes(0 To text.Length * 2 - 1) As Byte
        Dim j As Integer = 0
        For i As Integer = 0 To text.Length - 1
            Dim ch As Integer = AscW(text.Chars(i))
            bytes(j) = CByte(ch And &HFF)
            bytes(j + 1) = CByte(ch >> 8)
            j += 2
        Next
        Return bytes
    End Function

    ''' ================================================================================
    ''' <summary>
    ''' Converts the specified Byte array to string
    ''' </summary>
    ''' <param name="value">The value to convert</param>
    ''' <returns>A String</returns>
    ''' <remarks>
    ''' If <paramref name="value"/> is <c>Nothing</c>, this method returns
    ''' <c>Nothing</c>. If <paramref name="value"/> is a <c>Byte</c> array, it
    ''' invokes <see cref="ByteArrayToString6(System.Byte())"/>. 
    ''' Otherwise, it returns the result of the object's
    ''' <c>ToString</c> method.
    ''' </remarks>
    ''' ================================================================================
    Public Function ByteArrayToString6(ByVal value As Object) As String
        Dim bytes As Byte() = TryCast(value, Byte())
        If bytes IsNot Nothing Then Return ByteArrayToString6(bytes)
        ' Nothing returns Nothing here, while FixNullString0 returns "".
        If value Is Nothing Then Return Nothing
        Return value.ToString
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the specified <c>Byte</c> array to a <c>String</c>.
    ''' </summary>
    ''' <param name="bytes">A <c>Byte</c> array</param>
    ''' <returns>Returns a String</returns>
    ''' =========================================================================================
    Public Function ByteArrayToString6(ByVal bytes() As Byte) As String
        Dim builder As New StringBuilder
        ' Bytes are read as low/high pairs. An odd trailing byte becomes a character with a
        ' zero high byte. Example: {&H41, 0, &H42} gives "AB".
        For i As Integer = 0 To bytes.Length - 1 Step 2
            Dim ch As UInt16 = bytes(i)
            ' The shifted high byte is at most &HFF00 and the low byte at most &HFF, so the
            ' sum always fits in UInt16.
            If i + 1 < bytes.Length Then ch += CUShort(bytes(i + 1)) << 8
            builder.Append(ChrW(ch))
        Next
        Return builder.ToString
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the Variant Byte array to a <c>String</c>.
    ''' </summary>
    ''' <param name="bytes">A Variant Byte array.</param>
    ''' <returns>The converted string.</returns>
    ''' =========================================================================================
    Public Function ByteArrayToString6(ByVal bytes As VB6Array(Of Byte)) As String
        Return ByteArrayToString6(bytes.Items)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Clones the values of the collection into a new collection.
    ''' </summary>
    ''' <param name="enumerator">The values to be copied.</param>
    ''' <returns>Returns a collection with copied members.</returns>
    ''' =========================================================================================
    Public Function CloneCollection6(ByVal enumerator As IEnumerable) As IEnumerable
        ' Element references are copied into a new List, and the items themselves are not
        ' cloned. enumerator must not be Nothing.
        Dim Clone As New List(Of Object)
        For Each item As Object In enumerator
            Clone.Add(item)
        Next
        Return Clone
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Clones the values of the collection into a new collection.
    ''' </summary>
    ''' <param name="enumerator">The values to be copied.</param>
    ''' <returns>Returns a collection with copied members.</returns>
    ''' =========================================================================================
    Public Function CloneCollection6(ByVal enumerator As Object) As IEnumerable
        ' Values that are not IEnumerable fail the CType with InvalidCastException.
        Return CloneCollection6(CType(enumerator, IEnumerable))
    End Function

    ' *** Copy arrays

    ''' <summary>
    ''' Clones the specified array.
    ''' </summary>
    ''' <returns>The cloned array.</returns>
    ''' <remarks>
    ''' <p>
    ''' The cloned array is a different memory reference. Unless deep cloning is used,
    ''' the content of both the original and cloned arrays refer to the same
    ''' object references.
    ''' </p>
    ''' </remarks>
    Public Function CloneArray6(Of T)(ByVal arr() As T, _
       Optional ByVal deepCloning As Boolean = False) As T()
        Dim type As Type = GetType(T)
        ' A False request is upgraded when the element type needs deep cloning, but an
        ' explicit True is never downgraded.
        If deepCloning = False Then _
           deepCloning = TypeRequiresDeepCloning(type)
        ' Nothing and empty arrays come back as the same instance, not a copy.
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        If deepCloning = True Then
            ' The new array runs from 0 to the source's upper bound and is filled element by
            ' element.
            Dim length As Integer = arr.GetUpperBound(0)
            Dim newArray(0 To length) As T
            For i As Integer = 0 To length
                Dim value As Object = arr(i)
                If value Is Nothing Then
                    ' *** Do nothing

                    ' *** An array within an array
                ElseIf TypeOf value Is Array Then
                    value = CloneArrayDeep(CType(value, Array))

                    ' *** Assume VB6 array
                ElseIf TypeOf value Is IVB6Array Then
                    value = CType(value, IVB6Array).Clone(True)

                    ' *** Otherwise assume it's a class supporting ICloneable
                Else
                    ' Elements that are neither arrays nor IVB6Array must implement
                    ' ICloneable, otherwise the cast throws InvalidCastException.
                    value = CType(value, ICloneable).Clone()
                End If
                newArray(i) = CType(value, T)
            Next
            Return newArray
        Else
            ' Array.Clone makes a shallow copy: value-type elements are copied, and reference
            ' elements are shared with the source.
            Return CType(arr.Clone, T())
        End If
    End Function

    ''' <summary>
    ''' Clones the specified array.
    ''' </summary>
    ''' <returns>The cloned array.</returns>
    ''' <remarks>
    ''' <p>
    ''' <paramref name="deepCloning"/> specifies whether the values are to be cloned.
    ''' If False, deep cloning is still used when the element type requires it.
    ''' </p>
    ''' </remarks>
    Public Function CloneArray6(Of T)(ByVal arr(,) As T, _
       Optional ByVal deepCloning As Boolean = False) As T(,)
        Dim type As Type = GetType(T)
        If deepCloning = False Then _
           deepCloning = TypeRequiresDeepCloning(type)
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        If deepCloning = True Then
            ' Each dimension runs from 0 to the source's upper bound. Element handling follows
            ' the same rules as the one-dimensional overload.
            Dim length0 As Integer = arr.GetUpperBound(0)
            Dim length1 As Integer = arr.GetUpperBound(1)
            Dim newArray(0 To length0, 0 To length1) As T
            For i As Integer = 0 To length0
                For j As Integer = 0 To length1
                    Dim value As Object = arr(i, j)
                    If value Is Nothing Then
                        ' *** Do nothing

                        ' *** An array within an array
                    ElseIf TypeOf value Is Array Then
                        value = CloneArrayDeep(CType(value, Array))

                        ' *** Assume VB6 array
                    ElseIf TypeOf value Is IVB6Array Then
                        value = CType(value, IVB6Array).Clone(True)

                        ' *** Otherwise assume it's a class supporting ICloneable
                    Else
                        value = CType(value, ICloneable).Clone()
                    End If
                    newArray(i, j) = CType(value, T)
                Next
            Next
            Return newArray
        Else
            Return CType(arr.Clone, T(,))
        End If
    End Function

    ''' <summary>
    ''' Clones the specified array.
    ''' </summary>
    ''' <returns>The cloned array.</returns>
    ''' <remarks>
    ''' <p>
    ''' <paramref name="deepCloning"/> specifies whether the values are to be cloned.
    ''' If False, deep cloning is still used when the element type requires it.
    ''' </p>
    ''' </remarks>
    Public Function CloneArray6(Of T)(ByVal arr(,,) As T, _
       Optional ByVal deepCloning As Boolean = False) As T(,,)
        Dim type As Type = GetType(T)
        If deepCloning = False Then _
           deepCloning = TypeRequiresDeepCloning(type)
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        If deepCloning = True Then
            ' Each dimension runs from 0 to the source's upper bound. Element handling follows
            ' the same rules as the one-dimensional overload.
            Dim length0 As Integer = arr.GetUpperBound(0)
            Dim length1 As Integer = arr.GetUpperBound(1)
            Dim length2 As Integer = arr.GetUpperBound(2)
            Dim newArray(0 To length0, 0 To length1, 0 To length2) As T
            For i As Integer = 0 To length0
                For j As Integer = 0 To length1
                    For k As Integer = 0 To length2
                        Dim value As Object = arr(i, j, k)
                        If value Is Nothing Then
                            ' *** Do nothing

                            ' *** An array within an array
                        ElseIf TypeOf value Is Array Then
                            value = CloneArrayDeep(CType(value, Array))

                            ' *** Assume VB6 array
                        ElseIf TypeOf value Is IVB6Array Then
                            value = CType(value, IVB6Array).Clone(True)

                            ' *** Otherwise assume it's a class supporting ICloneable
                        Else
                            value = CType(value, ICloneable).Clone()
                        End If
                        newArray(i, j, k) = CType(value, T)
                    Next
                Next
            Next
            Return newArray
        Else
            Return CType(arr.Clone, T(,,))
        End If
    End Function

    ''' <summary>
    ''' Clones the specified array.
    ''' </summary>
    ''' <returns>The cloned array.</returns>
    ''' <remarks>
    ''' <p>
    ''' <paramref name="deepCloning"/> specifies whether the values are to be cloned.
    ''' If False, deep cloning is still used when the element type requires it.
    ''' </p>
    ''' </remarks>
    Public Function CloneArray6(Of T)(ByVal arr(,,,) As T, _
       Optional ByVal deepCloning As Boolean = False) As T(,,,)
        Dim type As Type = GetType(T)
        If deepCloning = False Then _
           deepCloning = TypeRequiresDeepCloning(type)
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        If deepCloning = True Then
            Dim length0 As Integer = arr.GetUpperBound(0)
            Dim length1 As Integer = arr.GetUpperBound(1)
            Dim length2 As Integer = arr.GetUpperBound(2)
            Dim length3 As Integer = arr.GetUpperBound(3)
            Dim newArray(0 To length0, 0 To length1, 0 To length2, 0 To length3) As T
            For i As Integer = 0 To length0
                For j As Integer = 0 To length1
                    For k As Integer = 0 To length2
                        For l As Integer = 0 To length3
                            Dim value As Object = arr(i, j, k, l)
                            If value Is Nothing Then
                                ' *** Do nothing

                                ' *** An array within an array
                            ElseIf TypeOf value Is Array Then
                                value = CloneArrayDeep(CType(value, Array))

                                ' *** Assume VB6 array
                            ElseIf TypeOf value Is IVB6Array Then
                                value = CType(value, IVB6Array).Clone(True)

                                ' *** Otherwise assume it's a class supporting ICloneable
                            ElseIf TypeOf value Is ICloneable Then
                                value = CType(value, ICloneable).Clone()

                            Else
                                ' In this overload a non-cloneable element raises
                                ' ArgumentException instead of failing on the cast.
                                Throw New ArgumentException("Array contains non-cloneable elements")
                            End If
                            newArray(i, j, k, l) = CType(value, T)
                        Next
                    Next
                Next
            Next
            Return newArray
        Else
            Return CType(arr.Clone, T(,,,))
        End If
    End Function

    ''' <summary>
    ''' Clones the specified VB6 array.
    ''' </summary>
    ''' <returns>The cloned array.</returns>
    ''' <remarks>
    ''' <p>
    ''' <paramref name="deepCloning"/> specifies whether the values are to be cloned.
    ''' </p>
    ''' </remarks>
    Public Function CloneArray6(Of T)(ByVal array As VB6Array(Of T), _
       Optional ByVal deepCloning As Boolean = False) As VB6Array(Of T)
        If array Is Nothing Then Return Nothing
        ' Clone is reached through the IVB6Array interface. deepCloning is passed on without
        ' the element-type upgrade applied to plain arrays.
        Dim i As IVB6Array = array
        Return CType(i.Clone(deepCloning), VB6Array(Of T))
    End Function

    ''' <summary>
    ''' Clones an array into a new array.
    ''' </summary>
    ''' <param name="value">The array to be copied.</param>
    ''' <returns>Returns a clone of the array, or the value itself if it isn't an array.</returns>
    ''' <remarks>
    ''' Uses <see cref="System.Array.Clone()" />.
    ''' </remarks>
    Public Function CloneArray6(ByVal value As Object) As Object
        ' Values that are not arrays come back as they are. Arrays get a shallow copy only.
        Dim arr As Array = TryCast(value, Array)
        If arr Is Nothing Then Return value
        Return arr.Clone()
    End Function

    ''' <summary>
    ''' Returns a value indicating whether the type requires deep cloning
    ''' </summary>
    Private Function TypeRequiresDeepCloning( _
       ByVal type As Type) As Boolean
        ' Primitives, Date, Decimal and Guid are plain values, so a shallow copy already
        ' duplicates them.
        If type.IsPrimitive = True Then Return False
        If type Is GetType(Date) Then Return False
        If type Is GetType(Decimal) Then Return False
        If type Is GetType(Guid) Then Return False
        ' Returns True only for array types and for value types that implement ICloneable.
        ' Reference types such as String, or classes even when cloneable, return False and
        ' stay shared unless the caller asks for deep cloning.
        If type.IsArray = False AndAlso (type.IsValueType = False OrElse _
           GetType(ICloneable).IsAssignableFrom(type) = False) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Clones the specified array and its elements.
    ''' </summary>
    ''' <returns>The cloned array.</returns>
    Private Function CloneArrayDeep(ByVal arr As Array) As Array
        ' Nothing and empty arrays come back as the same instance. Only ranks 1 to 3 are
        ' handled, and higher ranks throw ArgumentException.
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        If arr.Rank = 1 Then
            ' Array.Clone keeps the source's element type and lower bounds. Each element is
            ' then replaced by its own clone.
            Dim clonedArray As Array = CType(arr.Clone, Array)
            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                clonedArray.SetValue( _
                   CloneElement(arr.GetValue(i)), i)
            Next
            Return clonedArray
        ElseIf arr.Rank = 2 Then
            Dim clonedArray As Array = CType(arr.Clone, Array)
            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                For j As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                    clonedArray.SetValue( _
                       CloneElement(arr.GetValue(i, j)), i, j)
                Next
            Next
            Return clonedArray
        ElseIf arr.Rank = 3 Then
            Dim clonedArray As Array = CType(arr.Clone, Array)
            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                For j As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                    For k As Integer = arr.GetLowerBound(2) To arr.GetUpperBound(2)
                        clonedArray.SetValue( _
                           CloneElement(arr.GetValue(i, j, k)), i, j, k)
                    Next
                Next
            Next
            Return clonedArray
        Else
            Throw New ArgumentException( _
               "Deep cloning of arrays with 3 or more dimensions isn't supported")
        End If
    End Function

    ''' <summary>
    ''' Clones the specified array member.
    ''' </summary>
    ''' <returns>The cloned array element.</returns>
    Private Function CloneElement(ByVal element As Object) As Object
        ' Nested arrays are cloned recursively and ICloneable values through Clone. Anything
        ' else, including non-cloneable objects, is shared by reference.
        If element Is Nothing Then Return element
        If TypeOf element Is Array Then
            Return CloneArrayDeep(CType(element, Array))
        ElseIf TypeOf element Is ICloneable Then
            Return CType(element, ICloneable).Clone()
        Else
            Return element
        End If
    End Function

    ' *** Initialize arrays 

    ''' <summary>
    ''' Initialization of one-dimensional arrays.
    ''' </summary>
    ''' <param name="array">Array instance.</param>
    ''' <param name="ubound">The array's highest index.</param>
    Public Sub InitializeArray6(Of T As New)(ByRef array() As T, ByVal ubound As Integer)
        ' The caller's variable is replaced by the array that CreateArray6 builds, zero-based
        ' up to ubound. ByRef is what lets the caller see the new array.
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound)
    End Sub

    ''' <summary>
    ''' Initialization of two-dimensional arrays.
    ''' </summary>
    ''' <param name="array">Array instance.</param>
    ''' <param name="ubound">The highest index of the first dimension.</param>
    ''' <param name="ubound2">The highest index of the second dimension.</param>
    Public Sub InitializeArray6(Of T As New)(ByRef array(,) As T, ByVal ubound As Integer, _
       ByVal ubound2 As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound, _
           0, ubound2)
    End Sub

    ''' <summary>
    ''' Initialization of three-dimensional arrays.
    ''' </summary>
    ''' <param name="array">Array instance.</param>
    ''' <param name="ubound">The highest index of the first dimension.</param>
    ''' <param name="ubound2">The highest index of the second dimension.</param>
    ''' <param name="ubound3">The highest index of the third dimension.</param>
    Public Sub InitializeArray6(Of T As New)(ByRef array(,,) As T, ByVal ubound As Integer, _
       ByVal ubound2 As Integer, ByVal ubound3 As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound, _
           0, ubound2, 0, ubound3)
    End Sub

    ''' <summary>
    ''' Initializes the elements of an array, keeping its current size.
    ''' </summary>
    ''' <param name="array">Array instance.</param>
    Public Sub InitializeArray6(Of T As New)(ByRef array() As T)
        ' array must not be Nothing. Its upper bound is kept, but a new array replaces it
        ' along with its elements.
        InitializeArray6(Of T)(array, array.GetUpperBound(0))
    End Sub

    Public Sub InitializeArray6(Of T As New)(ByRef array(,) As T)
        ' The upper bounds are kept, and the lower bounds of the new array are 0.
        InitializeArray6(Of T)(array, array.GetUpperBound(0), array.GetUpperBound(1))
    End Sub

    Public Sub InitializeArray6(Of T As New)(ByRef array(,,) As T)
        InitializeArray6(Of T)(array, array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2))
    End Sub

#If SUPPORTS_ADODB Then
    ' *** Recordset ActiveConnection

    ''' <summary>Sets the active connection, making the <c>Recordset</c> object associated
    ''' with the specified <c>Connection</c> object.</summary>
    ''' <param name="rsObj">The <c>Recordset</c> object.</param>
    ''' <param name="connectionValue">The connection object being associated. This parameter
    ''' can be null, a String containing a Connection String, or a <c>Connection</c> object.
    ''' </param>
    ''' <remarks>Invokes either let_ActiveConnection or assigns the ActiveConnection
    ''' property depending on whether <paramref name="connectionValue"/> is received as a 
    ''' String or an object.</remarks>
    Public Sub SetRecordsetActiveConnection6(ByVal rsObj As Object, ByVal connectionValue As Object)
        ' rsObj must be an ADODB.Recordset, or the cast fails.
        Dim recordset As ADODB.Recordset = CType(rsObj, ADODB.Recordset)
        ' A String goes through let_ActiveConnection, the Let form that takes a connection
        ' string. Connection objects and Nothing use the property setter.
        If connectionValue IsNot Nothing AndAlso TypeOf connectionValue Is String Then
            CType(recordset, ADODB._Recordset).let_ActiveConnection(connectionValue.ToString)
        Else
            CType(recordset, ADODB._Recordset).ActiveConnection = connectionValue
        End If
    End Sub

    ' *** Recordset Source

    ''' <summary>
    ''' Specifies the data source for a <c>Recordset</c> object.
    ''' </summary>
    ''' <param name="rsObj">The <c>Recordset</c> object.</param>
    ''' <param name="sourceValue">The data source. This parameter can be null, a
    ''' String, or an object.</param>
    ''' <remarks>Invokes either let_Source or assigns the Source property depending on whether
    ''' <paramref name="sourceValue"/> is received as a 
    ''' String or an object.</remarks>
    Public Sub SetRecordsetSource6(ByVal rsObj As Object, ByVal sourceValue As Object)
        Dim recordset As ADODB.Recordset = CType(rsObj, ADODB.Recordset)
        ' SQL text goes through let_Source. Other objects and Nothing use the property setter.
        If sourceValue IsNot Nothing AndAlso TypeOf sourceValue Is String Then
            CType(recordset, ADODB._Recordset).let_Source(sourceValue.ToString)
        Else
            CType(recordset, ADODB._Recordset).Source = sourceValue
        End If
    End Sub
#End If

    ' *** Comparison functions

    Private m_DefaultNullValue6 As Object = False

    ''' <summary>
    ''' Specifies the default return value if any of the operands of a comparison function are null.
    ''' </summary>
    Public Property DefaultNullValue6() As Object
        Get
            ' One value is shared by all threads and by all six comparison functions, and it
            ' starts as False.
            Return m_DefaultNullValue6
        End Get
        Set(ByVal value As Object)
            m_DefaultNullValue6 = value
        End Set
    End Property

    ''' =========================================================================================
    ''' <summary>
    ''' Concatenates values.
    ''' </summary>
    ''' <param name="args">Values to concatenate.</param>
    ''' <returns>Returns the concatenated string.</returns>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> and 
    ''' <see cref="VB6VariantMethods.IsEmpty6" /> to verify the value of arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function Concat6(ByVal ParamArray args() As Object) As Object
        Dim i As Integer, v As Object
        ' args(0) seeds the result unconverted, so at least one argument is required. Null and
        ' Empty arguments after it are skipped, and if all of them are skipped the first
        ' argument comes back as it was, Null included. Example: Concat6(Null, "a", Empty,
        ' "b") gives "ab"; Concat6(Null, Null) gives Null.
        v = args(0)
        For i = 1 To UBound(args)
            If Not VB6VariantMethods.IsNull6(args(i)) And Not VB6VariantMethods.IsEmpty6(args(i)) Then
                ' A Null or Empty result so far becomes "" only when a real value is about to
                ' be appended.
                If VB6VariantMethods.IsNull6(v) Or VB6VariantMethods.IsEmpty6(v) Then v = ""
                v = CStr(v) & CStr(args(i))
            End If
        Next i
        Return v
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Tests for equality between two values.
    ''' </summary>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> and 
    ''' <see cref="VB6VariantMethods.IsObject6" /> to verify the value of arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function Equal6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Null on either side returns DefaultNullValue6, which need not be a Boolean. Objects
        ' compare by reference, and only plain values reach Compare6.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        ElseIf VB6VariantMethods.IsObject6(value1) OrElse VB6VariantMethods.IsObject6(value2) Then
            Return value1 Is value2
        Else
            Return (Compare6(value1, value2) = 0)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Tests for inequality between two values.
    ''' </summary>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> and 
    ''' <see cref="VB6VariantMethods.IsObject6" /> to verify the value of arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function NotEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Follows the same rules as Equal6. With a Null operand the result is the same
        ' DefaultNullValue6, not its negation.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        ElseIf VB6VariantMethods.IsObject6(value1) OrElse VB6VariantMethods.IsObject6(value2) Then
            Return value1 IsNot value2
        Else
            Return (Compare6(value1, value2) <> 0)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Tests if the value on the left side of a comparison is less than the value on the 
    ''' right side.
    ''' </summary>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> to verify the value of
    ''' arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function LessThan6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Null gives DefaultNullValue6. There is no object test here, so object operands reach
        ' Compare6 and raise Type mismatch there.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) < 0)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Tests if the value on the left side of a comparison is less than or equal to the 
    ''' value on the right side.
    ''' </summary>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> to verify the value of
    ''' arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function LessEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Follows the same Null and object rules as LessThan6.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) <= 0)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Tests if the value on the left side of a comparison is greater than the value on the 
    ''' right side.
    ''' </summary>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> to verify the value of
    ''' arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function GreaterThan6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Follows the same Null and object rules as LessThan6.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) > 0)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Tests if the value on the left side of a comparison is greater than or equal to the 
    ''' value on the right side.
    ''' </summary>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsNull6" /> to verify the value of
    ''' arguments passed in.</remarks>
    ''' =========================================================================================
    Public Function GreaterEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Follows the same Null and object rules as LessThan6.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) >= 0)
        End If
    End Function

    ''' <summary>
    ''' Compares two values.
    ''' </summary>
    ''' <param name="value1">First value to be compared</param>
    ''' <param name="value2">Second value to be compared</param>
    ''' <returns>
    ''' Returns 0 if values are equal, a negative number if <paramref name="value1"/> is less than 
    ''' <paramref name="value2" />, and a positive number if <paramref name="value1"/> is greater
    ''' than <paramref name="value2"/>.
    ''' </returns>
    ''' <remarks>Uses <see cref="VB6VariantMethods.IsEmpty6" /> to verify the value 
    ''' of arguments passed in.</remarks>
    Private Function Compare6(ByVal value1 As Object, ByVal value2 As Object) As Integer

        '
        ' Empty values are less than any other value
        '
        If VB6VariantMethods.IsEmpty6(value1) Then
            ' Two Empty values are equal. Empty against anything else is decided before any
            ' type check, so Empty never causes a Type mismatch.
            If VB6VariantMethods.IsEmpty6(value2) Then
                Return 0
            Else
                Return -1
            End If
        ElseIf VB6VariantMethods.IsEmpty6(value2) Then
            Return 1
        End If

        ' Objects and arrays have no value order and raise Type mismatch.
        If VB6VariantMethods.IsObject6(value1) OrElse VB6VariantMethods.IsObject6(value2) Then
            VB6Errors.TypeMismatch(Nothing)
        ElseIf VB6Methods.IsArray6(value1) OrElse VB6Methods.IsArray6(value2) Then
            VB6Errors.TypeMismatch(Nothing)
        Else
            ' Two strings compare as text with String.CompareTo, which uses the current
            ' culture, even when both look numeric. Example: "10" sorts before "9".
            If TypeOf value1 Is String AndAlso TypeOf value2 Is String Then
                Return value1.ToString.CompareTo(value2.ToString)
            ElseIf VB6Methods.IsNumeric6(value1) OrElse VB6Methods.IsNumeric6(value2) Then
                Try
                    Return GetNumericValue(value1).CompareTo(GetNumericValue(value2))
                Catch ex As Exception
                    VB6Errors.TypeMismatch(Nothing)
                End Try
            ElseIf TypeOf value1 Is Date OrElse TypeOf value2 Is Date Then
                Try
                    Return VB6Methods.CDate6(value1).CompareTo(VB6Methods.CDate6(value2))
                Catch ex As Exception
                    VB6Errors.TypeMismatch(Nothing)
                End Try
            Else
                ' Any other pair of values is compared by its ToString text.
                Return value1.ToString.CompareTo(value2.ToString)
            End If
        End If
        ' Reached only after a Type mismatch report that returns without throwing. The values
        ' then count as equal.
        Return 0
    End Function

    ''' <summary>
    ''' Converts a value to a Double. Strings are parsed with <see cref="Double.Parse" />
    ''' using the current culture.
    ''' </summary>
    ''' <param name="value">Value to be converted to a Double.</param>
    ''' <returns>The converted value.</returns>
    ''' <remarks>This method is used by <see cref="Compare6" />.</remarks>
    Private Function GetNumericValue(ByVal value As Object) As Double
        ' Variant wrappers are unwrapped first, so the String test sees the inner value.
        value = VB6VariantMethods.GetVB6VariantValue(value)
        If TypeOf value Is String Then
            ' NumberStyles.Number accepts a leading or trailing sign, a decimal point and the
            ' thousands separators of the current culture. Example: under en-US, "1,234.5"
            ' gives 1234.5. Parse failures throw, and Compare6 reports them as Type mismatch.
            Return Double.Parse(value.ToString, _
               System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.CurrentCulture)
        Else
            Return CDbl(value)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Checks whether the method is being called in a recursive fashion.
    ''' </summary>
    ''' <returns>Returns True if the method is called recursively, False otherwise.</returns>
    ''' <remarks>It scans the call stack of the current thread.</remarks>
    ''' =========================================================================================
    Public Function IsRecursiveMethodCall6() As Boolean
        ' Frame 0 is this method and frame 1 its caller. The call counts as recursive if the
        ' caller's method appears again further down the stack.
        Dim trace As New StackTrace
        Dim currentMethod As MethodBase = trace.GetFrame(1).GetMethod
        For i As Integer = 2 To trace.FrameCount - 1
            If currentMethod Is trace.GetFrame(i).GetMethod Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' ThreadStatic gives each thread its own flag, starting as False, so a value set on one
    ''' thread is not seen by others.
    ''' </summary>
    <ThreadStatic()> Private m_IsMsgBoxActive As Boolean

    ''' =========================================================================================
    ''' <summary>
    ''' Identifies whether a MsgBox is active, to prevent recursive calls
    ''' </summary>
    ''' <value>True if a message box is active, False otherwise.</value>
    ''' =========================================================================================
    Public Property IsMsgBoxActive() As Boolean
        Get
            Return m_IsMsgBoxActive
        End Get
        Set(ByVal value As Boolean)
            m_IsMsgBoxActive = value
        End Set
    End Property

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a string from Unicode to local encoding, and vice-versa.
    ''' </summary>
    ''' <param name="value">Any value to be converted, either a string or a byte array.</param>
    ''' <param name="convType">A value from VB6's vbStrConv constants.</param>
    ''' <param name="localeID">The locale in effect for Asian languages.</param>
    ''' <param name="returnByteArray">True if the return value must be a byte array,
    ''' or False if a string is returned.</param>
    ''' <returns>The converted string or byte array.</returns>
    ''' <remarks>Bytes are converted between Unicode and
    ''' <see cref="System.Text.Encoding.Default">System.Text.Encoding.Default</see>
    ''' (the system's ANSI code page).
    ''' </remarks>
    Public Function EncodeStr6(ByVal value As Object, _
       ByVal convType As VBA.VbStrConv, Optional ByVal localeID As Integer = 0, _
       Optional ByVal returnByteArray As Boolean = False) As Object

        ' Byte arrays are taken as raw character data. Any other value goes through the string
        ' branch below and comes back to this method as UTF-16 bytes.
        Dim bytes() As Byte = TryCast(value, Byte())
        Dim i As Integer
        If bytes IsNot Nothing Then
            If (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
                ' The input bytes are read as UTF-16 and narrowed to the system ANSI code
                ' page, which is what vbFromUnicode asks for.
                bytes = System.Text.Encoding.Convert( _
                   System.Text.Encoding.Unicode, System.Text.Encoding.Default, bytes)
                If returnByteArray Then Return bytes
                ' *** Pad an odd number of bytes unless the last byte is zero
                If bytes.Length Mod 2 <> 0 AndAlso bytes(bytes.Length - 1) <> 0 Then
                    ' Growing the array by one adds a zero byte, so Unicode.GetString below
                    ' receives whole two-byte units and the last ANSI byte is not lost.
                    ' Example: three ANSI bytes become {b0, b1, b2, 0}, which decode as two
                    ' characters.
                    ReDim Preserve bytes(0 To bytes.Length)
                End If
            Else
                ' *** Drop a trailing zero byte if the length is even
                If bytes.Length > 0 AndAlso bytes(bytes.Length - 1) = 0 AndAlso _
                   (bytes.Length Mod 2) = 0 Then
                    ' Walks the bytes one character at a time, stepping two bytes past a DBCS
                    ' lead byte, so the final zero is dropped only when it starts a character
                    ' of its own and is not the trail byte of a double-byte pair. Example:
                    ' {&H41, &H42, &H43, 0} reaches index 3, which holds zero, and shrinks to
                    ' three bytes.
                    i = 0
                    While i < bytes.Length
                        If APIWrappers.IsDBCSLeadingByte(bytes(i)) Then
                            i += 2
                        Else
                            i += 1
                        End If
                        If i = bytes.Length - 1 AndAlso bytes(i) = 0 Then
                            ' After the shrink, i equals the new length, which ends the While
                            ' loop without another test.
                            ReDim Preserve bytes(0 To i - 1)
                        End If
                    End While
                End If
                ' The bytes are read as ANSI in the system code page and widened to UTF-16,
                ' which is what vbUnicode asks for.
                bytes = System.Text.Encoding.Convert( _
                  System.Text.Encoding.Default, System.Text.Encoding.Unicode, bytes)
                If returnByteArray Then Return bytes
            End If
            ' Both encoding flags were handled by the byte conversion above, so they are
            ' cleared before StrConv applies the remaining options, such as case or width.
            convType = convType And Not (VBA.VbStrConv.vbFromUnicode Or VBA.VbStrConv.vbUnicode)
            ' After vbFromUnicode the string packs two ANSI bytes into each character, and
            ' StrConv works on that packed text.
            Return StrConv(System.Text.Encoding.Unicode.GetString(bytes), CType(convType, Microsoft.VisualBasic.VbStrConv), localeID)
        Else
            ' Nothing is treated as an empty string, and objects are reduced to their default
            ' member before CStr.
            If value Is Nothing Then value = ""
            value = VB6SpecialMethods.GetDefaultMember6(value)
            Dim textBytes() As Byte
            Dim s As String = CStr(value)
            ' The string's UTF-16 bytes go to the byte-array branch. For vbUnicode they are
            ' read there as ANSI bytes, so a string that holds packed ANSI bytes is widened
            ' back to text.
            textBytes = System.Text.Encoding.Unicode.GetBytes(s)
            If (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
                Return EncodeStr6(textBytes, convType, localeID, returnByteArray)
            ElseIf (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
                Return EncodeStr6(textBytes, convType, localeID, returnByteArray)
            Else
                ' Without vbFromUnicode or vbUnicode no byte work is needed, and StrConv
                ' handles the string directly.
                Return StrConv(s, CType(convType, Microsoft.VisualBasic.VbStrConv), localeID)
            End If
        End If
    End Function

    ' *** Double-byte string functions

    ''' <summary>
    ''' Returns the leftmost bytes of a string expression.
    ''' </summary>
    Public Function EncodeLeftB6(ByVal text As Object, ByVal length As Integer, _
       Optional ByVal returnByteArray As Boolean = False) As Object
        ' Strings become UTF-16 bytes, two per character, and byte arrays are used directly,
        ' so length counts bytes, not characters.
        Dim bytes() As Byte = EncodeAsTextBytes(text)
        Return EncodeExtractSubstring(bytes, 0, length, returnByteArray)
    End Function

    ''' <summary>
    ''' Returns the rightmost bytes of a string expression.
    ''' </summary>
    Public Function EncodeRightB6(ByVal text As Object, ByVal length As Integer, _
       Optional ByVal returnByteArray As Boolean = False) As Object
        Dim bytes() As Byte = EncodeAsTextBytes(text)
        ' The start offset is clamped at zero, so a length above the byte count returns all
        ' the bytes. Example: with 10 bytes, length 4 starts at offset 6.
        Return EncodeExtractSubstring(bytes, Math.Max(bytes.Length - length, 0), length, returnByteArray)
    End Function

    ''' <summary>
    ''' Returns the bytes of a string expression starting at the specified byte position.
    ''' </summary>
    Public Function EncodeMidB6(ByVal text As Object, ByVal start As Integer, _
       Optional ByVal returnByteArray As Boolean = False) As Object
        ' Passing Integer.MaxValue lets the four-argument overload take every byte from start
        ' to the end.
        Return EncodeMidB6(text, start, Integer.MaxValue, returnByteArray)
    End Function

    ''' <summary>
    ''' Returns the specified number of bytes of a string expression starting at the
    ''' specified byte position.
    ''' </summary>
    Public Function EncodeMidB6(ByVal text As Object, ByVal start As Integer, ByVal length As Integer, _
       Optional ByVal returnByteArray As Boolean = False) As Object
        Dim bytes() As Byte = EncodeAsTextBytes(text)
        ' start is 1-based, as in MidB. A start beyond the last byte returns an empty string
        ' or an empty byte array instead of raising an error.
        If start > bytes.Length Then
            If returnByteArray Then
                Return New Byte() {}
            Else
                Return ""
            End If
        End If
        ' Integer.MaxValue marks an omitted length and means "to the end". Example: with 10
        ' bytes, start 3 gives length 8, which covers bytes 3 through 10.
        If length = Integer.MaxValue Then length = bytes.Length - start + 1
        ' Converts the 1-based start to a zero-based offset. A start of 0 becomes -1 and is
        ' reported as Invalid procedure call by EncodeExtractSubstring.
        Return EncodeExtractSubstring(bytes, start - 1, length, returnByteArray)
    End Function

    ''' <summary>
    ''' Returns the Unicode bytes of the specified value; byte arrays are returned as they are.
    ''' </summary>
    Private Function EncodeAsTextBytes(ByVal source As Object) As Byte()
        ' A byte array is tested before variant unwrapping and is returned as the same
        ' instance, not a copy.
        If TypeOf source Is Byte() Then Return CType(source, Byte())
        source = VB6VariantMethods.GetVB6VariantValue(source)
        Dim text As String = Functions.FixNullString(source)
        Return Encoding.Unicode.GetBytes(text)
    End Function

    ''' <summary>
    ''' Returns a String OR Byte array extracted from source.
    ''' </summary>
    Private Function EncodeExtractSubstring(ByVal textBytes() As Byte, ByVal start As Integer, _
       ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object

        ' start is a zero-based offset here. A negative start or length is reported as Invalid
        ' procedure call.
        If start < 0 OrElse length < 0 Then
            VB6Errors.InvalidProcedureCall(Nothing)
        End If

        Dim buflen As Integer = length
        ' For a string result, an odd byte count is rounded up by one so the last byte gets a
        ' zero high byte. Example: length 3 gives buflen 4 with three copied bytes, which
        ' decode as two characters.
        If (Not returnByteArray) AndAlso length Mod 2 <> 0 Then
            buflen += 1
        End If
        ' A start past the end gives an empty buffer. A range running past the end is cut to
        ' the bytes that remain. Example: with 10 bytes, start 6 and length 8 give buflen and
        ' length 4.
        If start > textBytes.Length Then
            buflen = 0
        ElseIf start + length > textBytes.Length Then
            buflen = textBytes.Length - start
            length = buflen
        End If

        ' With buflen 0 this declares an array with upper bound -1, which is empty, so an
        ' empty result needs no separate case.
        Dim buf(0 To buflen - 1) As Byte
        If buflen > 0 Then
            ' Only length bytes are copied, so the padding byte added for an odd string result
            ' stays zero.
            Array.Copy(textBytes, start, buf, 0, length)
        End If

        If returnByteArray Then
            Return buf
        Else
            Return Encoding.Unicode.GetString(buf)
        End If
    End Function

    ''' <summary>
    ''' Reads the specified number of bytes from a file opened in Input or Binary mode.
    ''' </summary>
    Public Function EncodeInputB6(ByVal number As Integer, ByVal filenum As Integer, _
       Optional ByVal returnBytes As Boolean = False) As Object
        ' The file is read in characters, so an odd byte count is rounded up to a whole
        ' character. Example: 5 bytes need 6, which is 3 characters, and
        ' EncodeExtractSubstring then keeps 5 of the 6 bytes.
        Dim textLen As Integer = Functions.IIF(Of Integer)(number Mod 2 = 0, number, number + 1)
        Dim text As String = FileSystem.InputString(filenum, textLen \ 2)
        Dim bytes() As Byte = EncodeAsTextBytes(text)
        Return EncodeExtractSubstring(bytes, 0, number, returnBytes)
    End Function

    ''' <summary>
    ''' Maps the identifiers returned by ObjectPtr6 to the corresponding objects.
    ''' </summary>
    Private ObjectRefs As New Dictionary(Of Integer, WeakReference)

    ''' <summary>
    ''' Last identifier assigned by ObjectPtr6.
    ''' </summary>
    Private ObjectID As Integer = &H1000 ' 4096

    ''' <summary>
    ''' Gets an identifier for an object.
    ''' </summary>
    ''' <param name="obj">An object.</param>
    ''' <param name="forceGC">Forces garbage collection to cleanup WeakReference slots
    ''' being stored in the <c>ObjectRefs</c> Dictionary.</param>
    ''' <returns>An <c>Integer</c> representing the object's identifier.</returns>
    ''' <remarks>An identifier is not a memory address.</remarks>
    Public Function ObjectPtr6(ByVal obj As Object, _
       Optional ByVal forceGC As Boolean = False) As Integer
        ' Collection and pruning happen only on request. Without forceGC, entries whose
        ' objects were collected stay in ObjectRefs and their identifiers are not issued
        ' again.
        If forceGC Then
            System.GC.Collect()
            Dim killList As New List(Of Integer)
            For Each objRef As KeyValuePair(Of Integer, WeakReference) In ObjectRefs
                If objRef.Value.Target Is Nothing Then killList.Add(objRef.Key)
            Next
            ' Dead keys are gathered first and removed afterwards because a Dictionary cannot
            ' be changed while it is being enumerated. When no entry survives, numbering
            ' restarts at 4096, so an identifier handed out earlier can be issued again for
            ' another object.
            For Each objID As Integer In killList
                ObjectRefs.Remove(objID)
            Next
            ' *** Restart from the default baseline if the list is empty
            If ObjectRefs.Count = 0 Then ObjectID = 4096
        End If
        ' Matching uses Is, so two equal but distinct objects get different identifiers. The
        ' search is linear in the number of stored entries.
        For Each objRef As KeyValuePair(Of Integer, WeakReference) In ObjectRefs
            Dim value As Object = objRef.Value.Target
            If value Is obj Then Return objRef.Key
        Next
        ' *** If not found, add it to the ObjectRefs collection
        ObjectID += 8
        ' Identifiers step by 8 from the 4096 baseline: the first is 4104 and the next 4112.
        ' Only a WeakReference is stored, so registering an object does not keep it alive.
        ObjectRefs.Add(ObjectID, New WeakReference(obj))
        Return ObjectID
    End Function

    ''' <summary>
    ''' Gets an object reference from an identifier obtained by <see cref="ObjectPtr6" />.
    ''' </summary>
    ''' <param name="ptr">The id of an object obtained by <see cref="ObjectPtr6" />.</param>
    ''' <param name="throwIfNotFound">(Optional) Throw an exception if ptr can't be mapped to an object,
    ''' otherwise return <c>Nothing</c>.</param>
    ''' <exception cref="System.ApplicationException">Object not found: ptr can't be mapped
    ''' to an object and throwIfNotFound is True.</exception>
    Public Function ObjectFromPtr6(ByVal ptr As Integer, _
       Optional ByVal throwIfNotFound As Boolean = True) As Object
        Dim weakRef As WeakReference = Nothing
        ' An unknown identifier and one whose object has been collected are handled the same
        ' way: Nothing when throwIfNotFound is False, ApplicationException otherwise.
        If ObjectRefs.TryGetValue(ptr, weakRef) Then
            If weakRef.Target IsNot Nothing Then Return weakRef.Target
        End If
        If throwIfNotFound = False Then Return Nothing
        Throw New ApplicationException("Object not found")
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the name of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="name">The name to be changed to.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeName" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeName6(ByRef font As Font, ByVal name As String)
        ' A Font is replaced, not modified: the caller's ByRef variable receives the new Font
        ' from SupportMethods. The other FontChange overloads follow the same rule.
        font = SupportMethods.FontChangeName(font, name)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the size of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="size">The size to be changed to.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeSize" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeSize6(ByRef font As Font, ByVal size As Single)
        font = SupportMethods.FontChangeSize(font, size)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the bold style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to bold.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeBold" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeBold6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeBold(font, value)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the italic style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to italic.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeItalic" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeItalic6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeItalic(font, value)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the strikeout style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to strikeout.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeStrikeout" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeStrikeout6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeStrikeout(font, value)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the underline style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to underline.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeUnderline" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeUnderline6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeUnderline(font, value)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes GdiCharset font property.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="charset">The charset to change to.</param>
    ''' <remarks>Uses <see cref="SupportMethods.FontChangeGdiCharSet" />.</remarks>
    ''' =========================================================================================
    Public Sub FontChangeGdiCharSet6(ByRef font As Font, ByVal charset As Byte)
        font = SupportMethods.FontChangeGdiCharSet(font, charset)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the name of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="name">The name to be changed to.</param>
    ''' =========================================================================================
    Public Sub FontChangeName6(ByRef font As Font, ByVal name As Object)
        FontChangeName6(font, Functions.FixNullString(name))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the size of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="size">The size to be changed to.</param>
    ''' =========================================================================================
    Public Sub FontChangeSize6(ByRef font As Font, ByVal size As Object)
        FontChangeSize6(font, CSng(size))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the bold style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to bold.</param>
    ''' =========================================================================================
    Public Sub FontChangeBold6(ByRef font As Font, ByVal value As Object)
        ' CBool(Nothing) is False, so Nothing clears the style.
        FontChangeBold6(font, CBool(value))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the italic style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to italic.</param>
    ''' =========================================================================================
    Public Sub FontChangeItalic6(ByRef font As Font, ByVal value As Object)
        FontChangeItalic6(font, CBool(value))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the strikeout style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to strikeout.</param>
    ''' =========================================================================================
    Public Sub FontChangeStrikeout6(ByRef font As Font, ByVal value As Object)
        FontChangeStrikeout6(font, CBool(value))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the underline style of a font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to underline.</param>
    ''' =========================================================================================
    Public Sub FontChangeUnderline6(ByRef font As Font, ByVal value As Object)
        FontChangeUnderline6(font, CBool(value))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes GdiCharset font property.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="charset">The charset to change to.</param>
    ''' =========================================================================================
    Public Sub FontChangeGdiCharSet6(ByRef font As Font, ByVal charset As Object)
        FontChangeGdiCharSet6(font, CByte(charset))
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the name of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="name">The name to be changed to.</param>
    ''' =========================================================================================
    Public Sub FontChangeName6(ByRef font As Object, ByVal name As Object)
        ' A Font is changed directly. Any other value, Nothing included, is taken as a COM
        ' IFontDisp, converted to a Font, changed, and converted back into the caller's
        ' variable.
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeName6(resultFont, name)
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeName6(resultFont, name)
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the size of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="size">The size to be changed to.</param>
    ''' =========================================================================================
    Public Sub FontChangeSize6(ByRef font As Object, ByVal size As Object)
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeSize6(resultFont, CSng(size))
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeSize6(resultFont, CSng(size))
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the bold style of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to bold.</param>
    ''' =========================================================================================
    Public Sub FontChangeBold6(ByRef font As Object, ByVal value As Object)
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeBold6(resultFont, CBool(value))
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeBold6(resultFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the italic style of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to italic.</param>
    ''' =========================================================================================
    Public Sub FontChangeItalic6(ByRef font As Object, ByVal value As Object)
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeItalic6(resultFont, CBool(value))
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeItalic6(resultFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the strikeout style of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to strikeout.</param>
    ''' =========================================================================================
    Public Sub FontChangeStrikeout6(ByRef font As Object, ByVal value As Object)
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeStrikeout6(resultFont, CBool(value))
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeStrikeout6(resultFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes the underline style of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">The value to be assigned to underline.</param>
    ''' =========================================================================================
    Public Sub FontChangeUnderline6(ByRef font As Object, ByVal value As Object)
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeUnderline6(resultFont, CBool(value))
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeUnderline6(resultFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Changes GdiCharset property of a font or a COM font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="charset">The charset to change to.</param>
    ''' =========================================================================================
    Public Sub FontChangeGdiCharSet6(ByRef font As Object, ByVal charset As Object)
        Dim resultFont As Font = TryCast(font, Font)
        If resultFont IsNot Nothing Then
            FontChangeGdiCharSet6(resultFont, CByte(charset))
            font = resultFont
        Else
            resultFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeGdiCharSet6(resultFont, CByte(charset))
            font = AxHostSupport.GetIFontDispFromFont(resultFont)
        End If
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Gets the weight of the font.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <returns>Returns 700 for bold, otherwise 400.</returns>
    ''' =========================================================================================
    <Obsolete("The Font.Weight property isn't supported. This method always returns " & _
       "400 for regular fonts or 700 for bold fonts.")> _
    Public Function GetFontWeight6(ByVal font As Font) As Short
        ' Only the Bold style is read, so 700 and 400 are the only possible results.
        Return Functions.IIF(Of Short)((font.Style And FontStyle.Bold) <> 0, 700, 400)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Sets the corresponding font weight.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">Values of 400 or lower clear the bold style, values of 700 or
    ''' higher set it.</param>
    ''' =========================================================================================
    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold " & _
       "property to False if value is 400 or lower, or sets the Bold property to " & _
       "True if value is 700 or higher.")> _
    Public Sub SetFontWeight6(ByRef font As Font, ByVal value As Short)
        SetFontWeightCore(font, value)
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Sets the corresponding font weight.
    ''' </summary>
    ''' <param name="font">The font.</param>
    ''' <param name="value">Values of 400 or lower clear the bold style, values of 700 or
    ''' higher set it.</param>
    ''' =========================================================================================
    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold " & _
       "property to False if value is 400 or lower, or sets the Bold property to " & _
       "True if value is 700 or higher.")> _
    Public Sub SetFontWeight6(ByRef font As Font, ByVal value As Object)
        SetFontWeightCore(font, CShort(value))
    End Sub

    Friend Sub SetFontWeightCore(ByRef font As Font, ByVal value As Short)
        ' *** Modify the font only if necessary
        If font.Bold AndAlso value <= 400 Then
            FontChangeBold6(font, False)
        ElseIf Not font.Bold AndAlso value >= 700 Then
            FontChangeBold6(font, True)
        End If
    End Sub

    ' *** Data objects

    ''' <summary>
    ''' Wraps a COM data format object in a <see cref="VB6StdDataFormat" />.
    ''' </summary>
    Public Function FromStdDataFormat6(ByVal comFormat As Object) As VB6StdDataFormat
        Dim format As New VB6StdDataFormat
        ' Each call makes a new wrapper that holds the given COM object itself.
        format.InnerComObject = comFormat
        Return format
    End Function

    ''' <summary>
    ''' Returns the COM data format object wrapped by a <see cref="VB6StdDataFormat" />.
    ''' </summary>
    Public Function ToStdDataFormat6(ByVal netFormat As VB6StdDataFormat) As Object
        ' netFormat must not be Nothing.
        Return netFormat.InnerComObject
    End Function

    ' *** GDI related methods and extensions

    ''' =========================================================================================
    ''' <summary>
    ''' Returns the picture type value in an Image object.
    ''' </summary>
    ''' <param name="image">The image.</param>
    ''' <returns>Returns a PictureTypeConstant with the picture type value in the image.</returns>
    ''' =========================================================================================
    Public Function GetPictureType6(ByVal image As Image) As VBRUN.PictureTypeConstants
        ' MemoryBmp is the format of bitmaps created in code, so they count as bitmaps as
        ' well. Other formats, such as PNG, JPEG or GIF, give vbPicTypeNone. image must not be
        ' Nothing.
        If image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Bmp) OrElse _
           image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.MemoryBmp) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeBitmap
        ElseIf image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Icon) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeIcon
        ElseIf image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeMetafile
        ElseIf image.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeEMetafile
        Else
            Return VBRUN.PictureTypeConstants.vbPicTypeNone
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Returns the picture type value in an Image object.
    ''' </summary>
    ''' <param name="image">The image.</param>
    ''' <returns>Returns a PictureTypeConstant with the picture type value in the image.</returns>
    ''' =========================================================================================
    Public Function GetPictureType6(ByVal image As Object) As VBRUN.PictureTypeConstants
        Return GetPictureType6(CType(image, Image))
    End Function

    ''' <summary>Cached MethodInfo of the IPicture.GetHandle method.</summary>
    Private GetHandleMethodInfo As MethodInfo

    ''' =========================================================================================
    ''' <summary>
    ''' Returns the OLE handle of an image.
    ''' </summary>
    ''' <param name="image">The image for which to get the OLE handle.</param>
    ''' <returns>Returns an OLE Automation handle to the specified image.</returns>
    ''' =========================================================================================
    Public Function GetPictureHandle6(ByVal image As Image) As Integer
        If image Is Nothing Then Return 0
        Dim pictDisp As Object
        Dim sysDrawing As Assembly
        Dim pictureInterface As Type
        ' The IPicture interface is internal to System.Drawing, so GetHandle is found through
        ' reflection. The MethodInfo is looked up on the first call and cached for all later
        ' calls.
        If GetHandleMethodInfo Is Nothing Then
            sysDrawing = GetType(Bitmap).Assembly
            pictureInterface = sysDrawing.GetType("System.Drawing.SafeNativeMethods+IPicture")
            GetHandleMethodInfo = pictureInterface.GetMethod("GetHandle", _
               BindingFlags.Public Or BindingFlags.Instance)
        End If
        pictDisp = SupportMethods.ImageToIPicture(image)
        Dim handle As IntPtr = CType(GetHandleMethodInfo.Invoke(pictDisp, Nothing), IntPtr)
        ' In a 64-bit process, ToInt32 throws OverflowException when the handle does not fit
        ' in 32 bits.
        Return handle.ToInt32
    End Function

    ''' <summary>
    ''' Returns the handle of an Icon.
    ''' </summary>
    ''' <param name="icon">The Icon for which to get the handle.</param>
    ''' <returns>Returns the handle to the specified icon.</returns>
    Public Function GetPictureHandle6(ByVal icon As Icon) As Integer
        If icon Is Nothing Then Return 0
        ' Returns the Icon's own handle, not a copy.
        Return icon.Handle.ToInt32
    End Function

    ''' <summary>
    ''' Returns the handle of an Icon or Image.
    ''' </summary>
    ''' <param name="image">The Icon or Image for which to get the handle.</param>
    ''' <returns>Returns the handle to the specified icon or image.</returns>
    ''' <remarks>If the value isn't an <c>Icon</c>, it is converted to an <c>Image</c>
    ''' and <see cref="GetPictureHandle6(System.Drawing.Image)" /> is called.</remarks>
    Public Function GetPictureHandle6(ByVal image As Object) As Integer
        ' Icons take their own handle path, and every other value must cast to Image.
        If image Is Nothing Then Return 0
        If TypeOf image Is Icon Then
            Return GetPictureHandle6(CType(image, Icon))
        Else
            Return GetPictureHandle6(CType(image, Image))
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts the StdPicture object to an Image object.
    ''' </summary>
    ''' <param name="pict">The StdPicture object.</param>
    ''' <returns>Returns converted StdPicture. </returns>
    ''' =========================================================================================
    Public Function FromStdPicture6(ByVal pict As Object) As Image
        If pict Is Nothing Then Return Nothing
        ' A .NET Image is returned as the same instance and an Icon is converted locally. Only
        ' other values are treated as COM pictures.
        If TypeOf pict Is Image Then Return CType(pict, Image)
        If TypeOf pict Is Icon Then Return IconToBitmap6(pict)
        Dim image As Image
        ' Conversion through IPictureDisp is tried first. Any failure falls back to IPicture,
        ' and a failure there propagates to the caller.
        Try
            image = SupportMethods.IPictureDispToImage(pict)
        Catch ex As Exception
            image = SupportMethods.IPictureToImage(pict)
        End Try
        Return image
    End Function

    ''' <summary>
    ''' Converts an Image to a StdPicture object.
    ''' </summary>
    ''' <param name="image">The image to be converted.</param>
    ''' <returns>Returns a StdPicture object.</returns>
    Public Function ToStdPicture6(ByVal image As Image) As Object
        If image Is Nothing Then Return Nothing
        Dim stdPict As Object
        ' IPictureDisp is tried first and IPicture is the fallback, mirroring FromStdPicture6.
        Try
            stdPict = SupportMethods.ImageToIPictureDisp(image)
        Catch ex As Exception
            stdPict = SupportMethods.ImageToIPicture(image)
        End Try
        Return stdPict
    End Function

    ' Cursor -> StdPicture

    ''' <summary>
    ''' Returns a StdPicture from a cursor.
    ''' </summary>
    ''' <param name="cursor">The cursor to be converted.</param>
    ''' <returns>Returns a StdPicture from the cursor specified in <paramref name="cursor"/>. </returns>
    Public Function ToStdPicture6(ByVal cursor As Cursor) As Object
        Return SupportMethods.CursorToIPicture(cursor)
    End Function

    ' Icon -> StdPicture

    ''' <summary>
    ''' Returns a StdPicture from an icon.
    ''' </summary>
    ''' <param name="icon">The icon to be converted.</param>
    ''' <returns>Returns a StdPicture from the icon.</returns>
    Public Function ToStdPicture6(ByVal icon As Icon) As Object
        Return SupportMethods.IconToIPicture(icon)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a cursor, icon or image to a StdPicture object.
    ''' </summary>
    ''' <param name="image">The value to be converted.</param>
    ''' <returns>Returns the StdPicture from the value provided in <paramref name="image" />. </returns>
    ''' <remarks>If the value isn't a <c>Cursor</c> or an <c>Icon</c>, 
    ''' it is converted to an <c>Image</c> and <see cref="ToStdPicture6(System.Drawing.Image)" /> is called.</remarks>
    ''' =========================================================================================
    Public Function ToStdPicture6(ByVal image As Object) As Object
        ' Nothing is neither a Cursor nor an Icon and casts to a Nothing Image, so it returns
        ' Nothing. Other types throw InvalidCastException.
        If TypeOf image Is Cursor Then
            Return ToStdPicture6(CType(image, Cursor))
        ElseIf TypeOf image Is Icon Then
            Return ToStdPicture6(CType(image, Icon))
        Else
            Return ToStdPicture6(CType(image, Image))
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts StdFont to a Font.
    ''' </summary>
    ''' <param name="font">The StdFont to be converted.</param>
    ''' <returns>Returns the font as a Font.</returns>
    ''' =========================================================================================
    Public Function FromStdFont6(ByVal font As Object) As Font
        If font Is Nothing Then Return Nothing
        ' A .NET Font is returned as the same instance, and anything else goes to IFontToFont.
        If TypeOf font Is Font Then Return CType(font, Font)
        Return SupportMethods.IFontToFont(font)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a font to StdFont.
    ''' </summary>
    ''' <param name="font">The font to be converted.</param>
    ''' <returns>Returns the font as an StdFont.</returns>
    ''' =========================================================================================
    Public Function ToStdFont6(ByVal font As Font) As Object
        If font Is Nothing Then Return Nothing
        Return SupportMethods.FontToIFont(font)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a font to StdFont.
    ''' </summary>
    ''' <param name="font">The font to be converted.</param>
    ''' <returns>Returns the font as an StdFont.</returns>
    ''' =========================================================================================
    Public Function ToStdFont6(ByVal font As Object) As Object
        ' Nothing casts to a Nothing Font and returns Nothing. Values that are not a Font
        ' throw InvalidCastException.
        Return ToStdFont6(CType(font, Font))
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Returns the controls collection of a VB6 container.
    ''' </summary>
    ''' <param name="parent">The parent component.</param>
    ''' <returns>Returns the controls collection.</returns>
    ''' =========================================================================================
    Public Function GetControlsCollection(ByVal parent As IVB6ComponentContainer) As VB6ControlCollection
        Return parent.Controls6
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a bitmap to an icon.
    ''' </summary>
    ''' <param name="image">The bitmap.</param>
    ''' <returns>Returns an icon.</returns>
    ''' <remarks>If <paramref name="image" /> is an icon, it is returned as it is;
    ''' otherwise, if it isn't a bitmap, it returns Nothing.</remarks>
    ''' =========================================================================================
    Public Function BitmapToIcon6(ByVal image As Object) As Icon
        Dim bitmap As Bitmap = TryCast(image, Bitmap)
        If bitmap IsNot Nothing Then
            ' GetHicon creates an unmanaged icon handle, and Icon.FromHandle does not take
            ' ownership of it. The Icon is therefore cloned into one that owns its own copy,
            ' and the original handle is released with DestroyIcon.
            Dim hIcon As IntPtr = bitmap.GetHicon
            Dim result As Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone, Icon)
            APIWrappers.DestroyIconHandle(hIcon)
            Return result
        Else
            ' Icons pass through unchanged, and any other value gives Nothing.
            Return TryCast(image, Icon)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts an icon to bitmap.
    ''' </summary>
    ''' <param name="image">The icon.</param>
    ''' <returns>Returns a bitmap.</returns>
    ''' <remarks>If <paramref name="image" /> is a bitmap, it is returned as it is;
    ''' otherwise, if it isn't an icon, it returns Nothing.</remarks>
    ''' =========================================================================================
    Public Function IconToBitmap6(ByVal image As Object) As Bitmap
        Dim icon As Icon = TryCast(image, Icon)
        If icon IsNot Nothing Then
            ' ToBitmap makes a new Bitmap. Images that are not a Bitmap, such as metafiles,
            ' give Nothing.
            Return icon.ToBitmap
        Else
            Return TryCast(image, Bitmap)
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Releases the device context (DC) of the specified controls.
    ''' </summary>
    ''' <param name="controls">A list of controls (VB6Form, VB6PictureBox, or VB6UserControl)
    ''' involved in drawing.</param>
    ''' =========================================================================================
    Public Sub ReleaseHdc6(ByVal ParamArray controls() As Object)
        Dim cont As Object
        ' Controls are released in order. An unsupported entry, Nothing included, throws after
        ' the earlier entries were already released.
        For Each cont In controls
            If TypeOf cont Is VB6Form Then
                CType(cont, VB6Form).ReleaseHdc()
            ElseIf TypeOf cont Is VB6PictureBox Then
                CType(cont, VB6PictureBox).ReleaseHdc()
            ElseIf TypeOf cont Is VB6UserControl Then
                CType(cont, VB6UserControl).ReleaseHdc()
            Else
                Throw New ArgumentException("Invalid control type")
            End If
        Next
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Creates and shows an invisible form without border and taskbar button.
    ''' </summary>
    ''' <returns>Returns the invisible form.</returns>
    ''' =========================================================================================
    Public Function SplashScreenBugFix6() As Form
        Dim frm As New Form
        ' Show creates a real top-level window that Opacity 0 keeps invisible. The caller owns
        ' the returned form and has to close it.
        frm.Opacity = 0
        frm.ShowInTaskbar = False
        frm.FormBorderStyle = FormBorderStyle.None
        frm.Show()
        Return frm
    End Function

    ' *** OLE Color to System.Drawing.Color conversion methods

    ''' =========================================================================================
    ''' <summary>
    ''' Converts an OLE color value to a Color.
    ''' </summary>
    ''' <param name="value">The OLE color value.</param>
    ''' <returns>The corresponding Color.</returns>
    ''' <remarks>Uses <see cref="VB6Utils.FromOleColor" />.</remarks>
    ''' =========================================================================================
    Public Function FromOleColor6(ByVal value As Int32) As System.Drawing.Color
        Return VB6Utils.FromOleColor(value)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts an OLE color value to a Color.
    ''' </summary>
    ''' <param name="value">The OLE color value.</param>
    ''' <returns>The corresponding Color.</returns>
    ''' <remarks>Uses <see cref="VB6Utils.LongToInt" />.</remarks>
    ''' =========================================================================================
    Public Function FromOleColor6(ByVal value As Int64) As System.Drawing.Color
        Return FromOleColor6(VB6Utils.LongToInt(value))
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts an OLE color value to a Color.
    ''' </summary>
    ''' <param name="value">A Color, a numeric value, or an enumerated value used as 
    ''' color value.</param>
    ''' <returns>The corresponding Color.</returns>
    ''' =========================================================================================
    Public Function FromOleColor6(ByVal value As Object) As System.Drawing.Color
        ' A Color passes through. Int16, Int32 and enum values are read as Int32. Other
        ' numeric values, numeric strings included, go through Int64 and VB6Utils.LongToInt.
        If TypeOf value Is System.Drawing.Color Then
            Return CType(value, System.Drawing.Color)
        ElseIf TypeOf value Is Int16 OrElse _
           TypeOf value Is Int32 OrElse _
           (value IsNot Nothing AndAlso value.GetType.IsEnum) Then
            Return FromOleColor6(CType(value, Int32))
        ElseIf IsNumeric(value) Then
            Return FromOleColor6(CType(value, Int64))
        Else
            Throw New ArgumentException("Invalid color value")
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a color value to an OLE Color value.
    ''' </summary>
    ''' <param name="value">Color value.</param>
    ''' <returns>The OLE color value.</returns>
    ''' <remarks>Uses <see cref="VB6Utils.ToOleColor" />.</remarks>
    ''' =========================================================================================
    Public Function ToOleColor6(ByVal value As System.Drawing.Color) As Int32
        Return VB6Utils.ToOleColor(value)
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Converts a color value to an OLE Color value.
    ''' </summary>
    ''' <param name="value">A Color or a numeric value.</param>
    ''' <returns>The OLE color value.</returns>
    ''' =========================================================================================
    Public Function ToOleColor6(ByVal value As Object) As Int32
        If TypeOf value Is System.Drawing.Color Then
            Return ToOleColor6(CType(value, System.Drawing.Color))
        ElseIf IsNumeric(value) Then
            ' Numbers are taken as OLE colours without translation and must fit in Int32,
            ' otherwise CType throws OverflowException.
            Return CType(value, Int32)
        Else
            Throw New ArgumentException("Invalid color value")
        End If
    End Function

    ''' =========================================================================================
    ''' <summary>
    ''' Shifts the tab order of the specified control.
    ''' </summary>
    ''' <param name="control">The control to be shifted.</param>
    ''' <param name="newTabIndex">The new Tab index.</param>
    ''' <param name="setFocusNow">True if focus is to be set, False otherwise.</param>
    ''' =========================================================================================
    Public Sub SetTabIndex6(ByVal control As Control, ByVal newTabIndex As Integer, _
             Optional ByVal setFocusNow As Boolean = False)
        Dim oldTabIndex As Integer = control.TabIndex
        ' If the index is unchanged, no sibling is renumbered.
        If oldTabIndex = newTabIndex Then Exit Sub
        Dim controlItem As Control
        ' Siblings between the old and new positions shift by one to close the gap. Example:
        ' with indices 0 to 4, moving the control from 3 to 1 turns 1 and 2 into 2 and 3;
        ' moving it from 1 to 3 turns 2 and 3 into 1 and 2. control.Parent must not be
        ' Nothing.
        For Each controlItem In control.Parent.Controls
            If newTabIndex < oldTabIndex Then
                ' control.TabIndex still equals oldTabIndex here because the control is
                ' reassigned only after the loop. The strict comparisons keep the control
                ' itself from shifting.
                If controlItem.TabIndex >= newTabIndex AndAlso _
                   controlItem.TabIndex < control.TabIndex Then controlItem.TabIndex += 1
            Else
                If controlItem.TabIndex > oldTabIndex AndAlso _
                   controlItem.TabIndex <= newTabIndex Then controlItem.TabIndex -= 1
            End If
        Next
        control.TabIndex = newTabIndex
        If setFocusNow = True Then control.Focus()
    End Sub

    ''' =========================================================================================
    ''' <summary>
    ''' Shifts the tab order of the specified control.
    ''' </summary>
    ''' <param name="control">The control to be shifted.</param>
    ''' <param name="newTabIndex">The new Tab index.</param>
    ''' <param name="setFocusNow">True if focus is to be set, False otherwise.</param>
    ''' =========================================================================================
    Public Sub SetTabIndex6(ByVal control As Object, ByVal newTabIndex As Integer, _
             Optional ByVal setFocusNow As Boolean = False)
        SetTabIndex6(CType(control, Control), newTabIndex, setFocusNow)
    End Sub

    ''' <summary>
    ''' Freezes control fonts to avoid automatic updates when the container's font 
    ''' is changed. Must be called after InitializeComponent.
    ''' </summary>
    ''' <remarks>
    ''' Child controls that share the container's font get a copy of it; the method
    ''' is applied recursively to controls that have children.
    ''' </remarks>
    Public Sub FreezeControlsFont6(ByVal container As Control)
        Dim control As Control
        For Each control In container.Controls
            ' Is compares references: a child without a Font of its own returns the
            ' container's Font object. Assigning a clone stops later container font changes
            ' from reaching that child.
            If control.Font Is container.Font Then control.Font = CType(container.Font.Clone, Font)
            ' Grandchildren are compared with their direct parent's font, which may be the
            ' clone just assigned, so they get a clone of it too.
            If control.HasChildren Then FreezeControlsFont6(control)
        Next
    End Sub

#If SUPPORTS_DAO_DATA Then
    ''' =========================================================================================
    ''' <summary>
    ''' Updates data-aware controls.
    ''' </summary>
    ''' <param name="data">A VB6 Data object.</param>
    ''' <param name="raiseRepositionEvent">Indicates whether the <c>Reposition</c> event 
    ''' is to be raised.</param>
    ''' =========================================================================================
    Public Sub UpdateBoundControls6(ByVal data As VB6Data, _
       Optional ByVal raiseRepositionEvent As Boolean = False)
        data.UpdateControls(raiseRepositionEvent)
    End Sub
#End If

#If SUPPORTS_RDO Then
    ''' =========================================================================================
    ''' <summary>
    ''' Updates data-aware controls.
    ''' </summary>
    ''' <param name="data">A VB6 RemoteData object.</param>
    ''' <param name="raiseRepositionEvent">Indicates whether the <c>Reposition</c> event 
    ''' is to be raised.</param>
    ''' =========================================================================================
    Public Sub UpdateBoundControls6(ByVal data As VB6RemoteData, _
       Optional ByVal raiseRepositionEvent As Boolean = False)
        data.UpdateControls(raiseRepositionEvent)
    End Sub
#End If

    ''' <summary>
    ''' Updates data-aware controls.
    ''' </summary>
    ''' <param name="data">An instance of <c>VB6Data</c> or <c>VB6RemoteData</c>.</param>
    ''' <param name="raiseRepositionEvent">Indicates whether the <c>Reposition</c> event 
    ''' is to be raised.</param>
    Public Sub UpdateBoundControls6(ByVal data As Object, _
       Optional ByVal raiseRepositionEvent As Boolean = False)
        ' Only VB6Data and VB6RemoteData are accepted. Nothing or any other type throws
        ' ArgumentException.
#If SUPPORTS_DAO_DATA Or SUPPORTS_RDO Then
        If TypeOf data Is VB6Data Then
            UpdateBoundControls6(CType(data, VB6Data), raiseRepositionEvent)
        ElseIf TypeOf data Is VB6RemoteData Then
            UpdateBoundControls6(CType(data, VB6RemoteData), raiseRepositionEvent)
        Else
            Throw New ArgumentException("Unsupported data control")
        End If
#Else
        Throw New ArgumentException("Unsupported data control")
#End If
    End Sub

    ''' <summary>
    ''' Reassigns the ForeColor and BackColor properties of a container and of all its
    ''' child controls through their OLE color values.
    ''' </summary>
    ''' <param name="container">A container within which to convert
    ''' ForeColor and BackColor properties.</param>
    Public Sub ConvertSystemColors6(ByVal container As Control)
        Dim colorRef As Int32
        ' Each colour makes a round trip through its OLE value. The container is converted
        ' before its children, and the recursion reaches every descendant.
        colorRef = VB6Utils.ToOleColor(container.ForeColor)
        container.ForeColor = VB6Utils.FromOleColor(colorRef)
        colorRef = VB6Utils.ToOleColor(container.BackColor)
        container.BackColor = VB6Utils.FromOleColor(colorRef)
        Dim control As Control
        For Each control In container.Controls
            ConvertSystemColors6(control)
        Next
    End Sub

End Module
