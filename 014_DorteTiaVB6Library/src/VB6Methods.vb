Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

#Disable Warning IDE0079
#Disable Warning BC42105 ' The Function '...' doesn't return a value on all code paths
#Disable Warning BC42353
#Disable Warning BC42351

''' <summary>
''' Provides the replacement methods for some VB6/VBA functions and statements
''' that have been moved or changed in .NET.
''' </summary>
Public Module VB6Methods

    ''' <summary>
    ''' The high bit is set, so as an Integer this is negative (-2147221504), the same value as VB's
    ''' vbObjectError.
    ''' </summary>
    Public Const VBObjectError6 As Integer = &H80040000

    ''' <summary>VB6 globals that the forms use bare: Show's modal flag and Printer.Orientation.</summary>
    Public Const vbModeless As Integer = 0, vbModal As Integer = 1, vbPRORLandscape As Integer = VBRUN.PrinterObjectConstants.vbPRORLandscape

    ''' <summary>
    ''' Per thread, so Dir6 enumerations on different threads keep separate pending entries. It is
    ''' Nothing on each thread until Dir6(pattern) runs there.
    ''' </summary>
    <ThreadStatic>
    Private dirQueue As Queue(Of String)


    ' *******************************************************************************
    '  First the statements and functions implemented by Microsoft.VisualBasic.Strings
    ' *******************************************************************************

#Region "Microsoft.VisualBasic.Strings"

#Region "Conversions"

    ''' <summary>
    ''' Converts a numeric or string value to a Boolean value.
    ''' Remarks: VB6 treats Boolean values as numbers, except that it
    ''' consider 0 equal to False and all other values (beyond the support for
    ''' Null and Empty) to True.
    ''' </summary>
    Public Function CBool6(ByVal value As Object) As Boolean
        ' remove unwanted spaces
        value = TrimString0(value)

        ' disallow null values
        If VB6VariantMethods.IsNull6(value) Then VB6Errors.InvalidUseOfNull(Nothing)

        ' get the default value of this object, if possible
        value = VB6SpecialMethods.GetDefaultMember6(Of Boolean)(value)

        ' if it is a VB6Variant, just invoke me on its contained value
        If TypeOf value Is VB6Variant Then Return CBool6(DirectCast(value, VB6Variant).Value)

        ' if we get here this is a value type, so VB's CBool function can serve us well
        Return CBool(value)
    End Function
    ''' <summary>
    ''' Converts a value to a String.
    ''' </summary>
    Public Function CStr6(ByVal value As Object) As String
        ' Nothing is treated like Empty and gives "".
        If value Is Nothing OrElse VB6VariantMethods.IsEmpty6(value) Then
            ' Empty is converted to the empty string
            Return ""

        ElseIf VB6VariantMethods.IsNull6(value) Then
            ' Null throws error 94
            VB6Errors.InvalidUseOfNull(Nothing)
            Return Nothing

        ElseIf TypeOf value Is VB6Variant Then
            ' unwrap Variants
            Return CStr6(DirectCast(value, VB6Variant).Value)

        ElseIf TypeOf value Is String Then
            ' return strings as is
            Return value.ToString()

        ElseIf TypeOf value Is Byte() Then
            ' convert byte arrays using the local code page (supports DBCS chars)
            Return VB6Support.ByteArrayToString6(DirectCast(value, Byte()))

        Else
            ' numbers and dates convert as CStr does, use the Str6 function for the rest
            value = VB6SpecialMethods.GetDefaultMember6(Of Integer)(value)
            If TypeOf value Is Date OrElse IsNumeric(value) Then Return CStr(value)
            Return Str6(value)
        End If
    End Function
    ''' <summary>
    ''' Converts a numeric or string expression to a Double value.
    ''' </summary>
    Public Function CDbl6(ByVal value As Object) As Double
        ' remove unwanted spaces
        value = TrimString0(value)

        ' if it is a VB6Variant, see what to do...
        If TypeOf value Is VB6Variant Then
            With DirectCast(value, VB6Variant)
                ' return 0 if it is empty
                If .IsEmpty Then Return 0.0#

                ' special processing if contained value is an object: try to invoke its default member
                If .VarType = VariantType.Object Then
                    ' An Object variant holding Nothing raises the null-reference error. Only
                    ' Empty converts to 0.
                    If .Value Is Nothing Then VB6Errors.NullReference(Nothing)
                    ' The default member's value goes through CDbl6 again, so it may itself be a
                    ' Variant, a string or a date.
                    Return CDbl6(VB6SpecialMethods.GetDefaultMember6(.Value))
                End If

                ' for all other cases, continue with the contained value
                value = TrimString0(.Value)
            End With
        End If

        ' handle dates
        If TypeOf value Is Date Then Return VB6Support.DateToDouble6(value)

        ' exploits the type widening/narrowing functions
        If IsNumeric6_Optimized(value) Then Return CDbl(value)

        ' Reached only for values IsNumeric rejects. Null raises error 94, and any other type
        ' raises Type mismatch (13).
        If VB6VariantMethods.IsNull6(value) Then
            ' deals with Null
            VB6Errors.InvalidUseOfNull(Nothing)
        Else
            ' deals with other unsupported conversions
            VB6Errors.TypeMismatch(Nothing)
            Return 0.0#
        End If
    End Function

    ' unwrap fixed-length strings and string builders before testing whether the value is numeric
    Private Function IsNumeric6_Optimized(ByRef value As Object) As Boolean
        ' ByRef on purpose: a fixed-length string or StringBuilder6 is replaced by its text in the
        ' caller's variable, so the CDbl or CDec that follows converts that text, not the wrapper
        ' object.
        If TypeOf value Is IVB6FixedString Then
            value = CType(value, IVB6FixedString).Value
        ElseIf TypeOf value Is StringBuilder6 Then
            value = CType(value, StringBuilder6).ToString()
        End If
        Return IsNumeric(value)
    End Function

    ''' <summary>
    ''' Converts a numeric or string expression to a Decimal value.
    ''' </summary>
    Public Function CDec6(ByVal value As Object) As Decimal
        ' remove unwanted spaces
        value = TrimString0(value)

        ' if it is a VB6Variant, see what to do...
        If TypeOf value Is VB6Variant Then
            ' Unlike CDbl6, the contained value is passed back whole to CDec6, where it is trimmed
            ' and unwrapped again.
            With DirectCast(value, VB6Variant)
                ' return 0 if it is empty
                If .IsEmpty Then Return 0D

                ' special processing if contained value is an object: try to invoke its default member
                If .VarType = VariantType.Object Then
                    If .Value Is Nothing Then VB6Errors.NullReference(Nothing)
                    Return CDec6(VB6SpecialMethods.GetDefaultMember6(.Value))
                End If

                ' for all other cases, invoke CDec6 on contained value
                Return CDec6(.Value)
            End With
        End If

        ' handle dates
        If TypeOf value Is Date Then Return CDec(VB6Support.DateToDouble6(value))

        ' exploits the type widening/narrowing functions
        If IsNumeric6_Optimized(value) Then Return CDec(value)

        If VB6VariantMethods.IsNull6(value) Then
            ' deals with Null
            VB6Errors.InvalidUseOfNull(Nothing)
        Else
            ' deals with other unsupported conversions
            VB6Errors.TypeMismatch(Nothing)
            Return 0D
        End If
    End Function

    ''' <summary>
    ''' Converts an expression to a Short value.
    ''' </summary>
    Public Function CShort6(ByVal value As Object) As Short
        ' Strings are trimmed first. Nothing gives 0, fractions round half to even (2.5 gives 2),
        ' and values outside -32768 to 32767 throw OverflowException.
        Return CShort(TrimString0(value))
    End Function

    ''' <summary>
    ''' Converts an expression to an Integer value.
    ''' </summary>
    Public Function CInt6(ByVal value As Object) As Integer
        ' For example " 3.5 " gives 4. Values outside the Integer range throw OverflowException.
        Return CInt(TrimString0(value))
    End Function

    ''' <summary>
    ''' Converts an expression to a Byte value.
    ''' </summary>
    Public Function CByte6(ByVal value As Object) As Byte
        ' The range is 0 to 255, so -1 or 256 throws OverflowException.
        Return CByte(TrimString0(value))
    End Function

    ''' <summary>
    ''' Converts an expression to a Single value.
    ''' </summary>
    Public Function CSng6(ByVal value As Object) As Single
        ' A Single keeps about 7 significant digits, e.g. "16777217" converts to 16777216.
        Return CSng(TrimString0(value))
    End Function

    ' trim the value if it is a string, else return it unchanged
    Private Function TrimString0(ByVal value As Object) As Object
        ' The String test already excludes Nothing. Only strings are trimmed; numbers and variants
        ' pass through unchanged.
        If TypeOf value Is String AndAlso value IsNot Nothing Then
            Return Trim(VB6Support.FixNullString0(value.ToString()))
        End If
        Return value
    End Function

    ''' <summary>
    ''' Returns the number of seconds elapsed since midnight.
    ''' </summary>
    Public Function Timer6() As Single
        ' Timer is a Double. A Single keeps about 7 digits, so near the end of the day (about
        ' 86,400 seconds) values step by 1/128 s, about 8 ms. The count restarts at 0 at midnight.
        Return CSng(DateAndTime.Timer)
    End Function

    ''' <summary>
    ''' Returns an empty Variant (VariantType.Empty) with the
    ''' specified error value assigned to it.
    ''' </summary>
    Public Function CVErr6(ByVal errNumber As Integer) As Object
        ' create a VB6Variant with Empty value and Error type
        ' return it typed as a plain Object
        Return New VB6Variant(CObj(errNumber), VariantType.[Error])
    End Function
    ''' <summary>
    ''' Returns a value representing a date or a date with a time value.
    ''' </summary>
    Public Function CDate6(ByVal value As Object) As DateTime

        ' get the default member of this value, if any
        value = VB6SpecialMethods.GetDefaultMember6(Of DateTime)(value)

        ' try the right Date first: the right date D/M or M/D depends on current culture
        If IsDate(value) Then Return CDate(value)

        ' special cases if String
        Dim reversed As Object
        Dim result As DateTime
        ' Culture-based parsing runs first and the rewrites below run only when it fails, so an
        ' ambiguous value such as "05/06/2020" always takes the current culture's reading.
        If TypeOf value Is String Then
            If IsDateWithMonthNames(value, result) Then Return result

            ' dots as time separators, e.g. 06.00.00, should be equivalent to 06:00:00
            Dim valueWithColon As String = ReplaceDots(value)
            If valueWithColon IsNot Nothing Then
                ' return if the string becomes a valid date
                If IsDate(valueWithColon) Then Return CDate(valueWithColon)

                ' if not, use the normalized version from this point on
                value = valueWithColon
            End If
        End If

        ' try the wrong Date next, treating value as M/D
        reversed = ReverseDayMonth(value)
        ' Swaps the first two numbers, e.g. "13/05/2020" rejected under a month-first culture is
        ' retried as "05/13/2020".
        If reversed IsNot Nothing AndAlso IsDate(reversed) Then Return CDate(reversed)

        ' or as Y/M/D
        reversed = ReverseYearMonthDay(value)
        ' Rewrites year-first text in day-month-year order, e.g. "2020-05-13 10:00" becomes
        ' "13-05-2020 10:00".
        If reversed IsNot Nothing AndAlso IsDate(reversed) Then Return CDate(reversed)

        ' try as double value
        If IsNumeric(value) Then
            Dim d As Double = CDbl(value)
            ' The number is an OLE Automation date serial counted from 30 Dec 1899: 1.5 gives 31
            ' Dec 1899 12:00 and -1 gives 29 Dec 1899.
            Return (#12/30/1899#).AddDays(d)
        End If

        ' then throw an exception if unsuccessful
        VB6Errors.TypeMismatch(Nothing)
        Return #12/30/1899#

    End Function
    ''' <summary>
    ''' Returns a value indicating whether an expression can be converted to
    ''' a Date value.
    ''' </summary>
    Public Function IsDate6(ByVal value As Object) As Boolean
        If value Is Nothing Then Return False

        ' handle Empty values
        If TypeOf value Is VB6Variant Then
            ' according to VB6 doc, return False if this variant is Empty
            If CType(value, VB6Variant).IsEmpty Then Return False
        End If

        ' get the default member of this value, if any
        value = VB6SpecialMethods.GetDefaultMember6(Of DateTime)(value)

        ' from this point on the code mirrors CDate6
        ' try the right Date first
        If IsDate(value) Then Return True

        ' The checks below run in the same order as in CDate6.
        Dim reversed As String
        Dim valueWithColon As String
        If TypeOf value Is String Then
            If IsDateWithMonthNames(value) Then Return True

            valueWithColon = ReplaceDots(value)
            If valueWithColon IsNot Nothing Then
                If IsDate(valueWithColon) Then Return True
                value = valueWithColon
            End If
        End If

        ' try the wrong Date next, treating value as M/d/y or d/M/y
        reversed = ReverseDayMonth(value)
        If reversed IsNot Nothing AndAlso IsDate(reversed) Then Return True

        reversed = ReverseYearMonthDay(value)
        If reversed IsNot Nothing AndAlso IsDate(reversed) Then Return True

        ' A plain number returns False here, although CDate6 converts it as a date serial.
        Return False
    End Function
    ''' <summary>
    ''' Matches "Mon d yyyy" or "d Mon yyyy" with spaces or commas between the parts. Only English
    ''' month abbreviations are accepted, in any letter case.
    ''' </summary>
    Private Function IsDateWithMonthNames(ByVal value As Object, Optional ByRef dateValue As DateTime = #12/30/1899#) As Boolean
        Dim day As Integer
        Dim m As Match
        Dim month As Integer
        Dim monthDay1 As String = Functions.FixNullString(value)
        m = reRepDate1.Match(monthDay1)
        If Not m.Success Then m = reRepDate2.Match(monthDay1)

        If Not m.Success Then Return False

        day = CInt(m.Groups("d").Value)
        ' The patterns admit only the twelve names in monthNames, so IndexOf never returns -1 and
        ' month is always 1 to 12.
        month = Array.IndexOf(monthNames, m.Groups("m").Value.ToLower()) + 1
        Dim year As Integer = CInt(m.Groups("y").Value)

        ' handle two-digit dates
        If year >= 0 AndAlso year <= 29 Then
            year += 2000
        ElseIf year >= 30 AndAlso year <= 99 Then
            year += 1900
        End If

        If day < 1 OrElse day > DateTime.DaysInMonth(year, month) Then Return False

        ' if we are here then *value* is a valid date
        dateValue = New DateTime(year, month, day)
        Return True

    End Function

    ' replace dot as separator between hours, minutes and seconds in the Time portion with colon
    Private Function ReplaceDots(ByVal value As Object) As String
        Dim m As Match
        Dim v As String = Functions.FixNullString(value)
        ' Requires a full D/M/Y or D-M-Y date followed by a time with dotted parts. Every dot in
        ' the string then becomes a colon, e.g. "13/05/2020 06.30.00" becomes "13/05/2020
        ' 06:30:00".
        m = Regex.Match(v, "(?<dd>\d+)(?<sep>[/-])(?<mm>\d+)\k<sep>(?<yy>\d+)\s*(?<hh>\d+)\.(?<min>\d+)(\.(?<sec>\d+))?")
        If m.Success Then
            ' replace dot as time separator
            Return v.Replace(".", ":")

        Else
            ' return null if no dots in time part
            Return Nothing

        End If
    End Function
    ' The regular expressions that match dates with month name, like "Nov 22, 1963" or "1 oct, 1970"
    Private reRepDate1 As New Regex("^\s*(?<m>Jan|Feb|Mar|Apr|May|Jun|Jul|Aug|Sep|Oct|Nov|Dec)[ ,]+(?<d>\d{1,2})[ ,]+(?<y>\d{2,4})\s*$", RegexOptions.IgnoreCase)
    Private reRepDate2 As New Regex("^\s*(?<d>\d{1,2})[ ,]+(?<m>Jan|Feb|Mar|Apr|May|Jun|Jul|Aug|Sep|Oct|Nov|Dec)[ ,]+(?<y>\d{2,4})\s*$", RegexOptions.IgnoreCase)
    ' the array of recognized English month names
    Private monthNames() As String = {"jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec"}


    ' Return null if value is not a valid date
    Private Function ReverseDayMonth(ByVal value As Object) As String
        ' reverse these date formats: M/D and M-D
        Dim m As Match = Regex.Match(Functions.FixNullString(value), "(?<mm>\d+)(?<sep>[/-])(?<dd>\d+)\k<sep>(?<yy>\d+)(?<hh>.*)")
        ' Only the matched part is rebuilt. Text before the first digits is dropped and everything
        ' after the year is kept, e.g. "05/13/2020 10:00" becomes "13/05/2020 10:00".
        If m.Success Then
            Return String.Format("{1}{0}{2}{0}{3}{4}",
                                 m.Groups("sep").Value, m.Groups("dd").Value, m.Groups("mm").Value,
                                 m.Groups("yy").Value, m.Groups("hh").Value)
        Else
            Return Nothing
        End If
    End Function

    ' Return null if value is not a valid date
    Private Function ReverseYearMonthDay(ByVal value As Object) As String
        ' reverse these date formats: Y/M/D and Y-M-D
        Dim m As Match = Regex.Match(Functions.FixNullString(value), "(?<yy>\d+)(?<sep>[/-])(?<mm>0?[1-9]|1[0-2])\k<sep>(?<dd>\d+)(?<hh>.*)")
        ' The month group accepts only 1 to 12, optionally zero-padded, so a year-first value
        ' whose second number is 13 or more does not match.
        If m.Success Then
            Return String.Format("{1}{0}{2}{0}{3}{4}",
                                 m.Groups("sep").Value, m.Groups("dd").Value, m.Groups("mm").Value,
                                 m.Groups("yy").Value, m.Groups("hh").Value)
        Else
            Return Nothing
        End If
    End Function

    Private Function ReverseTailDayMonth(ByVal value As Object) As String
        ' reverse these date formats: Y/D/M and Y-D-M
        Dim m As Match = Regex.Match(Functions.FixNullString(value), "(?<yy>\d+)(?<sep>[/-])(?<dd>\d+)\k<sep>(?<mm>\d+)(?<hh>.*)")
        If m.Success Then
            Return String.Format("{1}{0}{2}{0}{3}{4}",
                                 m.Groups("sep").Value, m.Groups("yy").Value, m.Groups("mm").Value,
                                 m.Groups("dd").Value, m.Groups("hh").Value)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Left-aligns a String (or variable of any type other than an array).
    ''' </summary>
    Public Sub LSet6(ByRef var As String, ByVal value As String)
        ' Pads with spaces to var's current length, e.g. a 5-character var and "ab" give "ab   ".
        ' PadRight never shortens, so a longer value is stored whole. Neither var nor value may be
        ' Nothing.
        var = value.PadRight(var.Length)
    End Sub

    Public Sub LSet6(ByRef var As String, ByVal value As Object)
        ' LSet6 doesn't support conversions
        LSet6(var, Functions.FixNullString(value))
    End Sub

    ''' <summary>
    ''' Right-aligns a String (or variable of any type other than an array).
    ''' </summary>
    Public Sub RSet6(ByRef var As String, ByVal value As String)
        ' For example, a 5-character var and "ab" give "   ab". PadLeft never shortens a longer
        ' value.
        var = value.PadLeft(var.Length)
    End Sub

    Public Sub RSet6(ByRef var As String, ByVal value As Object)
        ' RSet6 doesn't support conversions
        RSet6(var, Functions.FixNullString(value))
    End Sub

    ''' <summary>
    ''' Used to left align an expression into a Variable.
    ''' Marked as obsolete because this version doesn't support LSet6 for structures, 
    ''' just for compatibility.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.LSet_Structures),
        System.Obsolete("The LSet keyword isn't supported for structures. This replacement method attempts to perform the copy but might crash the application.")>
    Public Sub LSet6(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, ByVal source As TSource)
        LSet6_Safe(dest, source)
    End Sub

    ''' <summary>
    ''' A version of LSet that marshals a copy of the source object onto the destination
    ''' object.
    ''' </summary>
    Friend Sub LSet6_Safe(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, ByVal source As TSource)
        ' copy the source structure to unmanaged memory
        Dim srcPtr As IntPtr
        ' Source is marshaled into an unmanaged block and read back as TDest, so fields match by
        ' position in the marshaled layout, not by name.
        Dim size As Integer = Math.Max(Marshal.SizeOf(GetType(TSource)), Marshal.SizeOf(GetType(TDest)))
        srcPtr = Marshal.AllocHGlobal(size)
        Marshal.Copy(New Byte(size - 1) {}, 0, srcPtr, size)
        Marshal.StructureToPtr(source, srcPtr, False)
        ' copy to the second structure
        dest = CType(Marshal.PtrToStructure(srcPtr, GetType(TDest)), TDest)
        ' free the allocated memory
        Marshal.FreeHGlobal(srcPtr)
    End Sub

#End Region

#Region "Math"

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Function Abs6(ByVal value As Boolean) As Integer
        ' VB converts True to -1, so Abs6(True) returns 1 and Abs6(False) returns 0.
        Return Math.Abs(CInt(value))
    End Function
    Public Function Abs6(ByVal value As SByte) As SByte
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Short) As Short
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Integer) As Integer
        ' Math.Abs throws OverflowException for Integer.MinValue (-2147483648), which has no
        ' positive Integer counterpart. The same holds for the SByte, Short and Long minimums.
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Long) As Long
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Single) As Single
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Double) As Double
        Return Math.Abs(value)
    End Function
    Public Function Abs6(ByVal value As Decimal) As Decimal
        Return Math.Abs(value)
    End Function
    ''' <summary>
    ''' A non-numeric string makes CDbl throw InvalidCastException.
    ''' </summary>
    Public Function Abs6(ByVal value As String) As Double
        Return Math.Abs(CDbl(value))
    End Function
    Public Function Abs6(ByVal value As VB6Variant) As VB6Variant
        Return VB6VariantMethods.CVar6(Abs6(value.Value))
    End Function
    Public Function Abs6(ByVal value As Object) As Object
        ' handle Decimal values
        If TypeOf value Is Decimal Then Return Abs6(CDec(value))

        ' throw an exception if value is Null
        If VB6VariantMethods.IsNull6(value) Then VB6Errors.InvalidUseOfNull(Nothing)

        ' convert any other numeric value to Double
        value = VB6VariantMethods.GetVB6VariantValue(value)
        ' Only Decimal keeps its type. Any other numeric, including a boxed Integer, comes back as
        ' a Double, e.g. Abs6(CObj(-5)) returns 5.0.
        Return Abs6(CDbl(value))
    End Function

    ''' <summary>
    ''' Returns a number rounded to a specified number of decimal places.
    ''' </summary>
    ''' <remarks>This method has been implemented in terms of Math.Round, which rounds
    ''' values ending in 5 in the last digit to the nearest even number.</remarks>
    Public Function Round6(ByVal value As Byte, Optional ByVal numDigits As Integer = 0) As Byte
        ' Rounding goes through Decimal, where an integral value is unchanged for any numDigits
        ' from 0 to 28. A negative numDigits throws ArgumentOutOfRangeException.
        Return Convert.ToByte(Math.Round(CDec(value), numDigits))
    End Function
    Public Function Round6(ByVal value As Short, Optional ByVal numDigits As Integer = 0) As Short
        Return Convert.ToInt16(Math.Round(CDec(value), numDigits))
    End Function
    Public Function Round6(ByVal value As Integer, Optional ByVal numDigits As Integer = 0) As Integer
        Return Convert.ToInt32(Math.Round(CDec(value), numDigits))
    End Function
    Public Function Round6(ByVal value As Single, Optional ByVal numDigits As Integer = 0) As Single
        ' The Single is widened to Double before rounding, so its binary error carries over, e.g.
        ' 2.675F widens to about 2.67499995 and rounds to 2.67.
        Return CSng(Math.Round(CDbl(value), numDigits))
    End Function
    Public Function Round6(ByVal value As Double, Optional ByVal numDigits As Integer = 0) As Double
        ' Math.Round rounds half to even, so 2.5 gives 2 and 3.5 gives 4. With digits, a binary
        ' Double can miss the midpoint, e.g. 2.675 rounded to 2 digits gives 2.67. numDigits must
        ' be 0 to 15 or ArgumentOutOfRangeException is thrown.
        Return Math.Round(value, numDigits)
    End Function
    Public Function Round6(ByVal value As Decimal, Optional ByVal numDigits As Integer = 0) As Decimal
        ' Decimal holds 2.675 exactly, so rounding it to 2 digits gives 2.68 (half to even).
        ' numDigits must be 0 to 28.
        Return Math.Round(value, numDigits)
    End Function
    Public Function Round6(ByVal value As String, Optional ByVal numDigits As Integer = 0) As Double
        Return Math.Round(CDbl(value), numDigits)
    End Function
    Public Function Round6(ByVal value As VB6Variant, Optional ByVal numDigits As Integer = 0) As VB6Variant
        ' Round6 doesn't throw an exception if the Variant is Null
        If value.IsNull Then Return value
        Return VB6VariantMethods.CVar6(Round6(value.Value, numDigits))
    End Function
    ''' <summary>
    ''' Null passes through and Decimal stays Decimal. Every other value is rounded as a Double.
    ''' </summary>
    Public Function Round6(ByVal value As Object, Optional ByVal numDigits As Integer = 0) As Object
        ' handle Decimal values
        If TypeOf value Is Decimal Then Return Round6(CDec(value), numDigits)

        ' leave Null values as they are
        If VB6VariantMethods.IsNull6(value) Then Return value

        ' convert any other numeric value to Double
        value = VB6VariantMethods.GetVB6VariantValue(value)
        Return Round6(CDbl(value), numDigits)
    End Function

    ''' <summary>
    ''' Returns an Integer indicating the sign (+ or -) of a number.
    ''' </summary>
    Public Function Sign6(ByVal value As Object) As Integer
        ' handle Decimal values
        If TypeOf value Is Decimal Then Return Math.Sign(CDec(value))

        ' throw an exception if value is Null
        If VB6VariantMethods.IsNull6(value) Then VB6Errors.InvalidUseOfNull(Nothing)

        ' convert any other numeric value to Double
        value = VB6VariantMethods.GetVB6VariantValue(value)
        ' Math.Sign throws ArithmeticException when the value converts to NaN.
        Return Math.Sign(CDbl(value))
    End Function

    ''' <summary>
    ''' Returns the square root of a supplied numeric expression.
    ''' </summary>
    Public Function Sqrt6(ByVal value As Object) As Double
        ' handle Decimal values
        If TypeOf value Is Decimal Then Return Math.Sqrt(CDbl(CDec(value)))

        ' throw an exception if value is Null
        If VB6VariantMethods.IsNull6(value) Then VB6Errors.InvalidUseOfNull(Nothing)

        ' convert any other numeric value to Double
        value = VB6VariantMethods.GetVB6VariantValue(value)
        ' A negative input gives Double.NaN. Math.Sqrt raises no error.
        Return Math.Sqrt(CDbl(value))
    End Function

#End Region

#Region "Information"
    ''' <summary>
    ''' Returns a Long containing the number of bytes needed to store
    ''' a variable or user-defined type.
    ''' </summary>
    Public Function Len6(ByVal value As String) As Integer
        ' handle the null string
        If value Is Nothing Then Return 0
        Return value.Length
    End Function
    Public Function Len6(ByVal value As Char) As Integer
        ' A NUL character counts as length 0 and any other character as 1.
        Return Functions.IIF(Asc(value) = 0, 0, 1)
    End Function
    Public Function Len6(ByVal value As Byte) As Integer
        ' Len on a numeric or Boolean value gives its storage size in bytes, e.g. 1 for Byte, 2
        ' for Boolean, 4 for Integer and 8 for Double.
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Boolean) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Short) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Integer) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Long) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Single) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Double) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Decimal) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As Date) As Integer
        Return Len(value)
    End Function
    Public Function Len6(ByVal value As StringBuilder6) As Integer
        ' handle StringBuilder6 objects
        Return value.Buffer.Length
    End Function
    Public Function Len6(ByVal value As VB6FixedString) As Integer
        ' handle VB6FixedString objects
        Return value.Value.Length
    End Function
    ''' <summary>
    ''' Resolves to the Object overload, which dispatches on the runtime type of the contained
    ''' value.
    ''' </summary>
    Public Function Len6(ByVal value As VB6Variant) As Integer
        ' just invoke me on contained value
        Return Len6(value.Value)
    End Function
    ''' <summary>
    ''' Marshal.SizeOf gives the marshaled, unmanaged size of the structure, which can differ from
    ''' its managed size.
    ''' </summary>
    Public Function Len6(ByVal value As System.ValueType) As Integer
        ' handle user-defined types
        Return Marshal.SizeOf(value)
    End Function
    ''' <summary>
    ''' Nothing counts as 0 and wrapper types are unwrapped before the general Len. A boxed Decimal
    ''' is measured by the length of its text, e.g. 12.5 gives 4.
    ''' </summary>
    Public Function Len6(ByVal value As Object) As Integer
        ' handle null strings
        If value Is Nothing Then Return 0
        ' handle strings
        If TypeOf value Is String Then Return Len6(CStr(value))
        ' handle fixed strings
        If TypeOf value Is IVB6FixedString Then Return Len6(CType(value, IVB6FixedString).Value)
        ' handle string builders
        If TypeOf value Is StringBuilder6 Then Return Len6(CType(value, StringBuilder6))
        ' handle decimals
        If TypeOf value Is Decimal Then Return Len(CStr(value))
        ' handle Variants
        If TypeOf value Is VB6Variant Then Return Len6(CType(value, VB6Variant))
        ' let .NET do its job
        Return Len(value)
    End Function

#End Region

#Region "Strings"

    ''' <summary>
    ''' Returns a character string constructed of the same character repeated a given number of times.
    ''' </summary>
    Public Function String6(ByVal number As Integer, ByVal character As Object) As String
        ' get the default member, if possible
        character = VB6SpecialMethods.GetDefaultMember6(Of Char)(character)

        ' A count of zero or a Null character gives "" before any conversion.
        If number = 0 OrElse VB6VariantMethods.IsNull6(character) Then
            Return ""
        ElseIf TypeOf character Is Integer Then
            ' interpret as character code
            Return StrDup(number, Chr(CInt(character)))
        Else
            ' StrDup uses only the first character of the text, e.g. String6(2, "xyz") returns
            ' "xx". An Integer above is a character code, so String6(3, 65) returns "AAA". A
            ' negative count makes StrDup throw ArgumentException.
            Return StrDup(number, character.ToString())
        End If
    End Function

    ''' <summary>
    ''' Returns a string or byte array converted as specified.
    ''' </summary>
    ''' <remarks>
    ''' This function handles Strings, variants containing strings and byte arrays.
    ''' Strings are converted to and from their ANSI form (byte arrays) without loss of
    ''' DBCS characters.
    ''' </remarks>
    Public Function StrConv6(ByVal [String] As Object, ByVal Conversion As VBA.VbStrConv, Optional ByVal LocaleID As Integer = 0) As Object
        ' A byte array is converted directly, then turned back into a string where possible to
        ' apply the remaining case and width flags.
        Dim originalArray As Byte() = TryCast([String], Byte())
        If originalArray IsNot Nothing Then
            ' convert the byte array and call us back
            Dim convertedArray As Byte() = StrConv6(originalArray, Conversion, LocaleID)
            ' we cannot convert back byte arrays whose length is odd
            If (convertedArray.Length Mod 2 = 0) = False And (Conversion And VBA.VbStrConv.vbFromUnicode) <> 0 Then Return convertedArray
            ' convert back to string and zero-out vbUnicode/vbFromUnicode flags
            Dim str1 As String = VB6Support.ByteArrayToString6(convertedArray)
            ' Clears vbUnicode and vbFromUnicode so the Framework StrConv sees only the case and
            ' width flags it supports.
            Conversion = Conversion And Not (VBA.VbStrConv.vbUnicode Or VBA.VbStrConv.vbFromUnicode)
            Return StrConv(str1, CType(Conversion, Global.Microsoft.VisualBasic.VbStrConv), LocaleID)
        End If


        ' handle Variants containing strings and other objects
        [String] = VB6SpecialMethods.GetDefaultMember6([String])
        Dim strInput As String = CStr([String])
        ' we cannot convert back strings whose length is odd
        If (strInput.Length Mod 2 = 0) = False And (Conversion And VBA.VbStrConv.vbFromUnicode) <> 0 Then
            ' convert to byte array and invoke us back
            Dim aBytes() As Byte = VB6Support.StringToByteArray6(strInput)
            Return StrConv6(aBytes, Conversion, LocaleID)
        Else
            ' do the required conversion on the string itself
            Return StrConv6(strInput, Conversion, LocaleID)
        End If
    End Function
    ' convert system vbUnicode and vbFromUnicode to DBCS
    Private Function StrConv6(ByVal value As String, ByVal convType As VBA.VbStrConv, Optional ByVal localeID As Integer = 0) As String
        If (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
            ' convert to Unicode array by assigning one byte each character
            Dim sb As New System.Text.StringBuilder()
            ' Each character becomes two characters, its low byte then its high byte, so "AB"
            ' turns into &H41, 0, &H42, 0 and the length doubles.
            For Each ch As Char In value
                sb.Append(Chr(AscW(ch) And 255))
                sb.Append(Chr(AscW(ch) >> 8))
            Next
            value = sb.ToString()
            ' clear the vbUnicode flag (necessary for Framework StrConv to work)
            convType = convType And Not VBA.VbStrConv.vbUnicode

        ElseIf (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
            ' convert from Unicode assuming two bytes for each character
            Dim sb As New System.Text.StringBuilder()
            ' One character is rebuilt from each pair, low byte first, e.g. Chr(&H41) & Chr(0)
            ' becomes "A". An odd trailing character is used alone with a zero high byte.
            For indx% = 0 To value.Length - 1 Step 2
                Dim c As UInt16 = CType(Asc(value.Chars(indx)), UInt16)
                If (indx + 1) < value.Length Then
                    c += CType(Asc(value.Chars(indx + 1)) << 8, UInt16)
                End If
                sb.Append(ChrW(c))
            Next
            value = sb.ToString()
            ' clear the vbFromUnicode flag (necessary for Framework StrConv to work)
            convType = convType And Not VBA.VbStrConv.vbFromUnicode
        End If
        Return StrConv(value, CType(convType, Global.Microsoft.VisualBasic.VbStrConv), localeID)
    End Function
    ' convert system vbUnicode and vbFromUnicode to DBCS
    Private Function StrConv6(ByVal value As Byte(), ByVal convType As VBA.VbStrConv, Optional ByVal localeID As Integer = 0) As Byte()
        Dim result As Byte() = value
        Dim pos As Integer = 0
        ' Two bytes are written for every input byte, so the result is twice the input length.
        If (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
            ' result is twice as long
            ReDim result(2 * value.Length - 1)
            For i As Integer = 0 To value.Length - 1
                Dim ansiValue As String = Chr(value(i))
                Dim bytes() As Byte = VB6Support.StringToByteArray6(ansiValue)
                result(pos) = bytes(0)
                result(pos + 1) = bytes(1)
                pos += 2
            Next

        ElseIf (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
            ' result is half as long
            Dim result2 As New List(Of Byte)
            ' Bytes are joined little-endian, e.g. {&H41, &H00} becomes U+0041. Each character is
            ' then encoded with Encoding.Default, the system ANSI code page, which can give one or
            ' two bytes, so the result is not always half the input length.
            For indx% = 0 To value.Length - 1 Step 2
                Dim c As UInt16 = value(indx)
                If (indx + 1) < value.Length Then
                    ' The low byte plus the high byte shifted by 8 is at most &HFFFF, so this
                    ' UInt16 sum cannot overflow.
                    c += CUShort(value(indx + 1)) << 8
                End If
                Dim ch As Char = ChrW(c)
                ' convert in default code page
                result2.AddRange(System.Text.Encoding.Default.GetBytes(CStr(ch)))
            Next
            result = result2.ToArray()
        End If
        Return result
    End Function

#End Region

#Region "Formatting"

    ''' <summary>
    ''' Returns a Variant (String) containing an expression formatted
    ''' according to instructions contained in a format expression.
    ''' </summary>
    Public Function Format6(ByVal expression As Object, Optional ByVal style As String = Nothing,
                            Optional ByVal firstDayOfWeek As Integer = 0, Optional ByVal firstWeekOfYear As Integer = 0) As String
        ' normalize Null and Empty values
        If VB6VariantMethods.IsNull6(expression) Then
            expression = DBNull.Value
        ElseIf VB6VariantMethods.IsEmpty6(expression) Then
            expression = ""
        Else
            ' we need this for Boolean true and false
            expression = VB6SpecialMethods.GetDefaultMember6(expression)
        End If
        ' A 0 casts to FirstDayOfWeek.System and FirstWeekOfYear.System, the system settings.
        Return SupportMethods.Format(expression, style, CType(firstDayOfWeek, Global.Microsoft.VisualBasic.FirstDayOfWeek), CType(firstWeekOfYear, Global.Microsoft.VisualBasic.FirstWeekOfYear))
    End Function

    ''' <summary>
    ''' Returns a Variant (String) of the String conversion of a number.
    ''' </summary>
    Public Function Str6(ByVal value As Object) As String
        value = VB6SpecialMethods.GetDefaultMember6(Of Integer)(value)
        ' the important difference from .NET is that positive numbers are returned with initial space
        If IsDate6(value) Then Return " " & Format(value, "")

        ' Str always uses a period as decimal separator and adds a leading space to non-negative
        ' numbers, e.g. 5 gives " 5" and -2.5 gives "-2.5".
        If IsNumeric(value) Then
            ' at least we can rely on Visual Basic here
            Return Str(value)
        End If

        ' Values that are neither dates nor numeric raise error 13.
        Err.Raise(13, Description:="Type mismatch")
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Returns a one-dimensional array of elements.
    ''' </summary>
    Public Function Split6(ByVal Expression As String, Optional ByVal Delimiter As String = " ",
            Optional ByVal Limit As Integer = -1, Optional ByVal Compare As CompareMethod = CompareMethod.Binary) As String()

        ' fix for zero-length strings
        If String.IsNullOrEmpty(Expression) Then
            ' Returns a zero-length array, so UBound is -1. Strings.Split would return one empty
            ' element for "" or Nothing.
            Dim result(-1) As String
            Return result
        Else
            Return Strings.Split(Expression, Delimiter, Limit, Compare)
        End If
    End Function
#End Region

    ' ********************************************************************
    '  Then the statements and functions implemented in other VB6libraries
    ' ********************************************************************

    ''' <summary>
    ''' Returns a String representing the name of a file or directory
    ''' that matches a specified pattern.
    ''' </summary>
    ''' <remarks>
    ''' When directories are requested, the "." and ".." entries are returned
    ''' for folders other than the root of a drive.
    ''' </remarks>
    Public Function Dir6(ByVal objPathName As Object, Optional ByVal attributes As FileAttribute = FileAttribute.Normal) As String
        ' get the default member if any
        objPathName = VB6SpecialMethods.GetDefaultMember6(objPathName)
        Dim fileName As String
        Dim pathName As String = VB6Support.FixNullString0(objPathName)
        ' Calling Dir here starts the enumeration that the parameterless Dir6 continues. Its first
        ' match is held back in the queue when dot entries are added.
        Dim result As String = Functions.FixNullString(Dir(pathName, attributes))

        ' reset the queue, which is used to place elements for dot and dots
        dirQueue = New Queue(Of String)()

        ' save the file name for later use, then remove it from the input argument
        fileName = Path.GetFileName(pathName)
        ' GetDirectoryName returns Nothing for a drive root such as "C:\" and "" for a bare
        ' pattern such as "*.txt".
        If Not String.IsNullOrEmpty(pathName) Then pathName = Path.GetDirectoryName(pathName)

        ' fix for scenario where none of the path names is provided
        If pathName Is Nothing Then pathName = ""

        ' consider the current directory if no pathName has been specified
        If pathName.Length > 0 Then pathName = Path.GetFullPath(pathName)

        ' add the items for dot and dots unless the folder is the root of a drive
        If (attributes And FileAttribute.Directory) <> 0 AndAlso Directory.Exists(pathName) AndAlso
            Not Regex.IsMatch(pathName, "^\p{L}:\\?$") Then
            ' Dots are added only for a listing of everything: no file part, or a pattern such as
            ' "*.*" or "*.". Calls then return ".", "..", the first real match, and then whatever
            ' Dir yields.
            If String.IsNullOrEmpty(fileName) OrElse Regex.IsMatch(fileName, "^\*\.+\*?$") Then
                dirQueue.Enqueue("..")
                dirQueue.Enqueue(result)
                result = "."
            End If
        End If

        Return result
    End Function


    ''' <summary>
    ''' Returns a String representing the name of the next file or directory
    ''' that matches the pattern of the previous call.
    ''' </summary>
    Public Function Dir6() As String
        ' return dots and dots-dots from the queue first
        If dirQueue IsNot Nothing AndAlso dirQueue.Count > 0 Then Return dirQueue.Dequeue()

        ' invoke the underlying dir function
        Return Functions.FixNullString(Dir())
    End Function

    ''' <summary>
    ''' Returns a Date indicating the date and time when a file was last modified.
    ''' </summary>
    Public Function FileDateTime6(ByVal pathName As String) As DateTime
        ' VB6's and .NET's file date/time functions behave differently when dealing
        ' with directories
        If Directory.Exists(pathName) Then
            ' raise error 53 for rooted directories
            If Path.IsPathRooted(pathName) Then VB6Errors.FileNotFound(Nothing)
            ' Only a relative directory path reaches this line. For a directory the creation time
            ' is returned, not the last write time.
            Return Directory.GetCreationTime(pathName)
        End If

        ' no difference for files
        Return FileDateTime(pathName)
    End Function
    Public Function FileDateTime6(ByVal pathName As Object) As DateTime
        Return FileDateTime6(VB6Support.FixNullString0(pathName))
    End Function

    ''' <summary>
    ''' Activates an application window matched with the title or the process ID provided
    ''' </summary>
    Public Sub AppActivate6(ByVal title As String, Optional ByVal wait As Boolean = False)
        If wait Then APIWrappers.WaitUntilInputFocus()
        AppActivate(title)
    End Sub
    Public Sub AppActivate6(ByVal processID As Integer, Optional ByVal wait As Boolean = False)
        ' Waiting is skipped when the target process already owns the foreground window.
        If wait AndAlso APIWrappers.GetForegroundProcessID() <> processID Then APIWrappers.WaitUntilInputFocus()
        AppActivate(processID)
    End Sub
    ''' <summary>
    ''' titleOrProcessID is declared as Object to correctly intercept calls with Variants
    ''' </summary>
    Public Sub AppActivate6(ByVal titleOrProcessID As Object, Optional ByVal wait As Boolean = False)
        ' Any numeric value, including a string such as "1234", is taken as a process ID, not a
        ' window title.
        If IsNumeric(titleOrProcessID) Then
            AppActivate6(CInt(titleOrProcessID), wait)
        Else
            AppActivate6(VB6Support.FixNullString0(titleOrProcessID), wait)
        End If
    End Sub

    ''' <summary>
    ''' Returns a Integer value indicating the subtype of a variable.
    ''' </summary>
    Public Function VarType6(ByVal value As Object) As VariantType
        ' handle empty values
        If value Is Nothing Then Return VariantType.Empty

        ' for VB6 arrays combine the Array flag with the type of the elements
        If TypeOf value Is IVB6Array Then
            Dim t As Type = value.GetType()
            ' The Array flag (8192) is combined with the VarType of the generic element type.
            Return VariantType.Array Or VB6Variant.GetVarType(t.GetGenericArguments()(0))
        End If

        If TypeOf value Is VB6Variant Then
            With DirectCast(value, VB6Variant)
                ' A VB6Variant reports its own stored VarType, not that of its contents.
                Return .VarType
            End With
        End If

        ' if this variant contains an object, invoke us on the underlying object
        value = VB6VariantMethods.GetVB6VariantValue(value)

        Return VB6Variant.GetVarType(value.GetType())

    End Function

    ''' <summary>
    ''' Returns a String that provides VB type information about a variable
    ''' </summary>
    Public Function TypeName6(ByVal value As Object) As String
        ' handle Nothing objects
        If value Is Nothing Then Return "Nothing"

        If TypeOf value Is VB6Variant Then
            Return DirectCast(value, VB6Variant).TypeName
        ElseIf value.GetType().IsCOMObject Then
            ' remove "Class" suffix for COM objects
            Return Functions.DeleteSuffix(TypeName(value), "Class")
        ElseIf value.GetType().IsArray Then
            ' Arrays report the element type plus "()", e.g. an Integer() array gives "Long()".
            Return TypeName6(value.GetType().GetElementType()) & "()"
        Else
            Return TypeName6(value.GetType())

        End If
    End Function

    Private Function TypeName6(ByVal type As Type) As String
        ' Microsoft.VisualBasic.TypeName doesn't see .NET library coclasses,
        ' so do my best to offer a similar functionality here
        Dim attr As VB6ObjectAttribute = Nothing
        ' Keeps the part after the first dot of the registered name, e.g. "Library.Widget" yields
        ' "Widget".
        If Functions.TryGetCustomAttribute(Of VB6ObjectAttribute)(type, attr) Then Return attr.TypeName.Split("."c)(1)

        ' no VB6Variant here
        If type Is GetType(VB6Variant) Then Return "Variant"

        ' return the VB6 name for all other intrinsic types
        Dim typeName As String = type.FullName
        ' if value is a Short => Integer
        If typeName = "System.Int16" Then Return "Integer"
        ' if value is an Int32 => Long
        If typeName = "System.Int32" Then Return "Long"
        If typeName = "System.DateTime" Then Return "Date"
        If typeName = "System.Decimal" Then
            ' handle according to treat decimal as currency switch
            Return Functions.IIF(VB6Variant.TreatCurrencyAsDecimal, "Decimal", "Currency")
        End If

        ' for all other types return the type name
        Return type.Name
    End Function

    ''' <summary>
    ''' Creates and returns a reference to an ActiveX object.
    ''' </summary>
    ''' <remarks> If DCOM support is installed, you can
    ''' optionally specify the name of the server where the object is created.</remarks>
    Public Function CreateObject6(ByVal progId As String, Optional ByVal serverName As String = "") As Object
        ' if no server is specified, look for a .NET type registered with this ProgID
        If String.IsNullOrEmpty(serverName) Then
            ' make sure the *VB6Utils.TypesWithProgID* table has been created
            VB6Utils.ParseClientAssembly()
            ' try to find the type from the ProgID dictionary
            Dim progType As Type = Nothing
            ' Registered .NET types are looked up only when no server is named, and a server name
            ' always goes to COM CreateObject. The matched type needs a public parameterless
            ' constructor for Activator.CreateInstance.
            If VB6Utils.TypesWithProgID.TryGetValue(progId, progType) Then
                Return Activator.CreateInstance(progType)
            End If
        End If

        ' use VB's CreateObject function for all other scenarios
        Return CreateObject(progId, serverName)
    End Function
    Public Function CreateObject6(ByVal progId As Object, Optional ByVal serverName As String = "") As Object
        ' handle Variants containing numbers or strings
        Return CreateObject6(VB6Support.FixNullString0(progId), serverName)
    End Function

    ''' <summary>
    ''' Returns a Variant containing an array.
    ''' </summary>
    Public Function Array6(ParamArray args() As Object) As Object
        ' Returns the ParamArray array itself, zero-based. With no arguments it is a zero-length
        ' array.
        Return args
    End Function

    ''' <summary>
    ''' Returns a Boolean value indicating whether a variable is an array.
    ''' </summary>
    Public Function IsArray6(ByVal value As Object) As Boolean
        ' VB6 array wrappers count as arrays even though they are not .NET arrays.
        If Not value Is Nothing AndAlso TypeOf value Is IVB6Array Then Return True
        value = VB6VariantMethods.GetVB6VariantValue(value)
        Return IsArray(value)
    End Function
    Public Function IsArray6(ByVal value As VB6Variant) As Boolean
        Return value.IsArray
    End Function
    Public Function IsArray6(Of T)(ByVal array As T()) As Boolean
        ' Chosen at compile time for typed arrays of rank 1 to 3, so no runtime check is made.
        Return True
    End Function
    Public Function IsArray6(Of T)(ByVal array As T(,)) As Boolean
        Return True
    End Function
    Public Function IsArray6(Of T)(ByVal array As T(,,)) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns a Boolean value indicating whether an expression denotes an Error value.
    ''' </summary>
    Public Function IsError6(ByVal value As Object) As Boolean
        If TypeOf value Is VB6Variant Then
            With CType(value, VB6Variant)
                ' An Error-typed variant counts as an error even when its contained value does
                ' not.
                If .IsError Then Return True
                ' test the contained value
                value = .Value
            End With
        End If
        Return IsError(value)
    End Function

    ''' <summary>
    ''' Returns a Boolean value that indicates whether an expression
    ''' has no object assigned to it.
    ''' </summary>
    Public Function IsNothing6(ByVal value As Object) As Boolean
        value = VB6VariantMethods.GetVB6VariantValue(value)
        Return IsNothing(value)
    End Function

    ''' <summary>
    ''' Returns a Boolean value indicating whether an expression can be evaluated as a number.
    ''' </summary>
    Public Function IsNumeric6(ByVal value As Object) As Boolean
        ' trim value if it is a string
        value = TrimString0(value)

        ' handle empty values
        If TypeOf value Is VB6Variant Then
            ' according to VB6 doc, return True if this variant is Empty
            If CType(value, VB6Variant).IsEmpty Then Return True
        End If
        ' unwrap the variant value
        value = VB6VariantMethods.GetVB6VariantValue(value)
        ' forward to standard method
        Return IsNumeric(value)
    End Function

    ''' <summary>
    ''' Prints output to the Immediate window
    ''' </summary>
    Public Sub DebugPrintLine6(ByVal ParamArray args() As Object)
        DebugPrint6(args)
        ' The trailing CRLF brings DebugColumn back to 0 through the LF rule in DebugPrint6.
        DebugPrint6(New Object() {vbCrLf})
    End Sub

    ' the column at which the next character will be printed (control chars not supported)
    <ThreadStatic> Private DebugColumn As Integer = 0

    Public Sub DebugPrint6(ByVal ParamArray args() As Object)
        For Each obj As Object In args
            Dim col As Integer = 0
            Dim output As String = VB6Utils.PrepareValueForPrint(col, obj)

            ' in this case col was the relative target column, make it absolute
            If col <> 0 Then
                ' handle negative column value correctly
                If col < 0 Then
                    ' Moves to the next multiple of 8, always by at least one space, e.g. from
                    ' column 13 three spaces reach 16, and from column 16 eight spaces reach 24.
                    output = New String(" "c, 8 - (DebugColumn Mod 8))
                ElseIf col > DebugColumn Then
                    ' Pads from the current column up to col, e.g. 10 spaces from column 5 to 15.
                    ' When col is at or left of the current column, output is left as prepared.
                    output = New String(" "c, col - DebugColumn)
                End If
            End If

            ' send the string to the debug stream
            Trace.Write(output)

            ' update column value (restarting after the last line feed)
            Dim crLf As Integer = output.LastIndexOf(ControlChars.Lf)
            If crLf < 0 Then
                DebugColumn += output.Length
            Else
                ' The column restarts after the last LF, e.g. "ab", LF, "cde" leaves DebugColumn
                ' at 3.
                DebugColumn = output.Length - crLf - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Displays a message in a dialog box
    ''' </summary>
    Public Function MsgBox6(ByVal prompt As Object,
                    Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly,
                    Optional ByVal title As String = Nothing) As MsgBoxResult

        ' extract the default member of objects
        prompt = VB6SpecialMethods.GetDefaultMemberIfObject(prompt)

        ' if second and third button are both the default ones, make the first button the default
        If (buttons And (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3)) = (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3) Then
            ' DefaultButton2 is 256 and DefaultButton3 is 512. When both bits are set (768) they
            ' are cleared, which leaves DefaultButton1.
            buttons = buttons And Not (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3)
        End If

        ' use the application title if none is provided
        If title Is Nothing Then title = VB6SpecialMethods.ClientInfo_Title()

        ' The Finally block resets the flag even when MsgBox throws, so IsMsgBoxActive does not
        ' stay True after the call.
        Try
            ' flag that a modal dialog is active
            VB6Support.IsMsgBoxActive = True

            Return MsgBox(VB6Utils.GetDisplayString(prompt), buttons, title)
        Finally
            VB6Support.IsMsgBoxActive = False
        End Try
    End Function

    ''' <summary>
    ''' Displays a prompt in a dialog box, waits for the user to input text or
    ''' click a button and then returns a String containing the contents of the
    ''' text box
    ''' </summary>
    ''' <remarks>This replacement method ignores the HelpFile and HelpContext parameters.</remarks>
    Public Function InputBox6(ByVal prompt As String, Optional ByVal title As String = Nothing,
                              Optional ByVal defaultResponse As String = "", Optional ByVal xpos As Integer = -1, Optional ByVal ypos As Integer = -1) As String
        ' use the application title if none is provided
        If title Is Nothing Then title = VB6SpecialMethods.ClientInfo_Title()

        ' As in MsgBox6, the flag is reset in Finally even if the dialog throws.
        Try
            ' flag that a modal dialog is active
            VB6Support.IsMsgBoxActive = True
            ' change lone CRs to CRLF
            prompt = ConvertCR(prompt)
            ' Both coordinates must be non-negative for a position to be used. Otherwise InputBox
            ' uses its default position.
            If xpos >= 0 AndAlso ypos >= 0 Then
                ' convert position from twips to pixels
                Dim pos As Point = VB6Utils.TwipsToPixelPoint(xpos, ypos)
                Return InputBox(prompt, title, defaultResponse, pos.X, pos.Y)
            Else
                Return InputBox(prompt, title, defaultResponse)
            End If

        Finally
            VB6Support.IsMsgBoxActive = False
        End Try
    End Function
    Private Function ConvertCR(ByVal text As String) As String
        ' A CR not followed by LF becomes CRLF and existing CRLF pairs are kept, e.g. "a", CR,
        ' "b", CR, LF becomes "a", CR, LF, "b", CR, LF.
        Return Regex.Replace(text, "\r(?!\n)", vbCrLf)
    End Function

    ''' <summary>
    ''' Saves a Picture object to a file.
    ''' </summary>
    ''' <remarks>The image is always saved in BMP (bitmap) format.</remarks>
    Public Sub SavePicture6(ByVal img As Image, ByVal filename As String)
        If img Is Nothing Then VB6Errors.InvalidPropertyValue(Nothing)
        ' The format is always BMP whatever the extension, so "pic.jpg" receives bitmap data.
        img.Save(filename, Imaging.ImageFormat.Bmp)
    End Sub
    Public Sub SavePicture6(ByVal img As Image, ByVal filename As Object)
        ' handle Variant values and convert to string
        SavePicture6(img, VB6Support.FixNullString0(filename))
    End Sub

    ''' <summary>
    ''' Loads a Picture object from a file.
    ''' </summary>
    ''' <remarks>
    ''' The replacement for this method supports only the file name argument.
    ''' It throws an exception if any other argument (size, colorDepth, x or y) is present.
    ''' </remarks>
    Public Function LoadPicture6(Optional ByVal filename As Object = Nothing, Optional ByVal size As Object = Nothing,
        Optional ByVal colorDepth As Object = Nothing, Optional ByVal x As Object = Nothing, Optional ByVal y As Object = Nothing) As Image
        ' get the default member if this is an object
        filename = VB6SpecialMethods.GetDefaultMemberIfObject(filename)
        Dim fname As String = VB6Support.FixNullString0(filename)

        ' if the FileName is not provided, return null
        If fname.Length = 0 Then Return Nothing

        ' only the file name argument is supported
        If size IsNot Nothing OrElse colorDepth IsNot Nothing OrElse x IsNot Nothing OrElse y IsNot Nothing Then
            VB6Errors.UnsupportedMember(Nothing, "The LoadPicture method isn't fully supported. The LoadPicture6 replacement throws an exception if any argument other the FileName is provided.")
        End If

        ' LoadPicture works even if file extension isn't correct, so sniff the format from the file content
        Dim imgBytes As Byte() = File.ReadAllBytes(fname)
        ' The stream is left open and undisposed because GDI+ keeps reading from the stream an
        ' Image was created from for the whole life of that image.
        Dim memstr As New MemoryStream(imgBytes)
        ' that's a special case for icon files
        If Functions.GetImageFormat(imgBytes) = ImgFormat.Icon Then
            ' If the bytes cannot be read as an icon, the exception is swallowed and the general
            ' image loader is tried.
            Try
                ' first try to create an icon
                Using ico As New Icon(memstr, 256, 256)
                    ' if this succeeds, return its bitmap image
                    Return ico.ToBitmap()
                End Using
            Catch ex As Exception
                ' otherwise proceed below
                memstr.Position = 0
            End Try
        End If
        ' in most cases just try and load the stream as an image
        Return Image.FromStream(memstr)

    End Function

    ''' <summary>
    ''' Closes all forms on all threads.
    ''' </summary>
    Public Sub ApplicationExit6()
        ' Set before Application.Exit so code running while the forms close can see that the
        ' application is exiting.
        ApplicationIsExiting = True
        Application.Exit()
    End Sub
    <ThreadStatic> Private m_App6 As VB6App
    ''' <summary>
    ''' Provides information about the current application.
    ''' </summary>
    Public ReadOnly Property App6 As VB6App
        Get
            ' ThreadStatic: each thread gets its own VB6App, created on first access from that
            ' thread.
            If m_App6 Is Nothing Then
                m_App6 = New VB6App()
            End If
            Return m_App6
        End Get
    End Property
    Friend ApplicationIsExiting As Boolean

    ''' <summary>
    ''' Yields execution so that the operating system can process other events.
    ''' </summary>
    Public Function DoEvents6() As Integer
        ' Returns 0 while Forms6 is Nothing.
        Application.DoEvents()
        ' return the number of loaded forms if possible
        Return If(Forms6 Is Nothing, 0, Forms6.Count)
    End Function
    ''' <summary>
    ''' Thread.Sleep(0) only gives up the rest of the time slice. -1 blocks forever and other
    ''' negative values throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function DoEvents6(ByVal milliseconds As Integer) As Integer
        ' sleep on the current thread, then process pending events
        Thread.Sleep(milliseconds)
        Return DoEvents6()
    End Function

    ''' <summary>
    ''' Returns one of two parts, depending on the evaluation of an expression.
    ''' </summary>
    Public Function IIf6(ByVal expression As Boolean, ByVal trueValue As Object, ByVal falseValue As Object) As Object
        ' The caller evaluates both trueValue and falseValue before this runs. Only the chosen one
        ' has its default member resolved.
        If expression Then
            Return VB6SpecialMethods.GetDefaultMember6(trueValue)
        Else
            Return VB6SpecialMethods.GetDefaultMember6(falseValue)
        End If
    End Function

    ''' <summary>
    ''' Selects and returns a value from a list of arguments
    ''' </summary>
    Public Function Choose6(ByVal index As Integer, ByVal ParamArray values() As Object) As Object
        ' handle objects returning a default member
        For i As Integer = 0 To values.Length - 1
            ' Writes into the ParamArray array, so when a caller passes an existing array its
            ' elements are replaced by their default members.
            values(i) = VB6SpecialMethods.GetDefaultMember6(values(i))
        Next
        ' invoke the support method
        ' VB6's Choose is one-based: index 1 gives the first value.
        Return Functions.Choose(Of Object)(index - 1, values)
    End Function

    ''' <summary>
    ''' Takes separate red, green, and blue values and returns a number representing an RGB color value.
    ''' </summary>
    Public Function RGB6(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Color
        ' RGB packs red into the low byte, then green, then blue, e.g. RGB(255, 0, 0) is 255 and
        ' RGB(0, 0, 255) is 16711680. That OLE value is then turned into a Color.
        Return VB6Support.FromOleColor6(RGB(red, green, blue))
    End Function
    Public Function RGB6(ByVal red As Object, ByVal green As Object, ByVal blue As Object) As Color
        ' CInt rounds half to even and turns Nothing into 0.
        Return RGB6(CInt(red), CInt(green), CInt(blue))
    End Function

    ''' <summary>
    ''' Returns a Long integer representing an RGB color code that corresponds to 1 of 16 colors.
    ''' </summary>
    Public Function QBColor6(ByVal colorNumber As Integer) As Color
        ' QBColor accepts 0 to 15 and throws ArgumentException for anything else.
        Return VB6Support.FromOleColor6(QBColor(colorNumber))
    End Function
    Public Function QBColor6(ByVal colorNumber As Object) As Color
        Return QBColor6(CInt(colorNumber))
    End Function

    <ThreadStatic> Private m_Printer6 As VB6Printer
    ''' <summary>
    ''' Gets or sets the current printer.
    ''' </summary>
    Public Property Printer6 As VB6Printer
        Get
            ' Per thread, like App6. The first read on a thread creates a default VB6Printer.
            If m_Printer6 Is Nothing Then m_Printer6 = New VB6Printer()
            Return m_Printer6
        End Get
        Set(ByVal value As VB6Printer)
            ' value must not be Nothing, because its PrinterObject is cleared on the next line.
            m_Printer6 = value
            ' clear the cached printer object of the new printer
            m_Printer6.PrinterObject = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Provides information about the list of printers.
    ''' </summary>
    <ThreadStatic>
    Friend m_Printers6 As VB6Printers
    Public ReadOnly Property Printers6 As VB6Printers
        Get
            If m_Printers6 Is Nothing Then
                m_Printers6 = New VB6Printers
            End If
            Return m_Printers6
        End Get
    End Property
    Private m_Screen6 As VB6Screen
    Public ReadOnly Property Screen6 As VB6Screen
        Get
            ' m_Screen6 is not ThreadStatic, so all threads share one VB6Screen, unlike App6 and
            ' Printer6.
            If m_Screen6 Is Nothing Then
                m_Screen6 = New VB6Screen()
            End If
            Return m_Screen6
        End Get
    End Property
    ''' <summary>
    ''' Provides access to the collection of loaded forms.
    ''' </summary>
    Friend m_Forms6 As VB6Forms
    Public ReadOnly Property Forms6 As VB6Forms
        Get
            ' Not created lazily: this stays Nothing until m_Forms6 is assigned, which DoEvents6
            ' allows for.
            Return m_Forms6
        End Get
    End Property
    Private m_Clipboard6 As VB6Clipboard
    Public ReadOnly Property Clipboard6 As VB6Clipboard
        Get
            ' Shared across threads, like Screen6.
            If m_Clipboard6 Is Nothing Then m_Clipboard6 = New VB6Clipboard()
            Return m_Clipboard6
        End Get
    End Property
    <ThreadStatic> Private m_Licenses6 As VB6Licenses
    ''' <summary>
    ''' Provides access to the Licenses collection.
    ''' </summary>
    Public ReadOnly Property Licenses6 As VB6Licenses
        Get
            If m_Licenses6 Is Nothing Then
                m_Licenses6 = New VB6Licenses()
            End If
            Return m_Licenses6
        End Get
    End Property

#Region "App-common load/unload methods"

    ''' <summary>
    ''' Loads a form into memory.
    ''' </summary>
    ''' <remarks>The form is created if needed; VB6Form instances also run their load sequence.</remarks>
    Public Sub Load6(Of T As {New, Form})(ByRef form As T)
        ' just create the form if it is an ordinary one
        If form Is Nothing Then form = New T()

        ' run the load sequence of VB6 forms
        If TypeOf form Is VB6Form Then
            ' Also runs for an instance that already existed, so every call reaches PerformLoad.
            DirectCast(CObj(form), VB6Form).PerformLoad()
        End If
    End Sub

    ''' <summary>
    ''' Unload a form from memory
    ''' </summary>
    Public Sub Unload6(ByVal form As VB6Form)
        ' forward to the common overload
        Unload6(form, True)
    End Sub

    <System.Obsolete("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
    Public Sub Load6(ByVal dataEnv As IVB6DataEnvironment)
        ' Always raises the unsupported-member error, with the same message as every other
        ' DataEnvironment path.
        VB6Errors.UnsupportedMember("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.", Nothing)
    End Sub
    <System.Obsolete("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
    Public Sub Unload6(ByVal dataEnv As IVB6DataEnvironment)
        VB6Errors.UnsupportedMember("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.", Nothing)
    End Sub

    ' late-bound load of forms
    Public Sub Load6(ByRef obj As Object)
        If obj Is Nothing Then
            VB6Errors.NullReference(Nothing)
        ElseIf TypeOf obj Is Form Then
            ' handle also VB6Form in the following method
            Dim frm As Form = CType(obj, Form)
            ' frm is never Nothing here, so no new instance is created. The ByRef round trip
            ' through frm lets the result be written back into obj.
            Load6(Of Form)(frm)
            obj = frm
        ElseIf TypeOf obj Is IVB6DataEnvironment Then
            ' deal with data environments
            VB6Errors.UnsupportedMember("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.", Nothing)
        Else
            ' raise an exception otherwise
            VB6Errors.CantUnload(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Closes the form, then hides it if *justHideIt* is True.
    ''' </summary>
    Public Sub Unload6(ByVal form As VB6Form, ByVal justHideIt As Boolean)
        ' don't bother if the application is in the process of exiting
        If VB6Form.ApplicationIsExiting Then Return
        ' this method has no effect if obj is a form that hasn't been loaded yet
        If Not form.HasBeenLoaded Then Exit Sub
        ' these flags ensure the we can unload safely VB6 forms
        form.FormIsHiding = False
        form.OnFormClosingExecuted = False
        ' this triggers the VB6Form.OnFormClosing event
        form.Close()
        ' hide this form if it has been unloaded
        If form.FormIsUnloaded AndAlso justHideIt Then form.Visible = False
    End Sub

    Public Sub Unload6(ByVal obj As Object)
        If obj Is Nothing Then
            VB6Errors.NullReference(Nothing)
        ElseIf TypeOf obj Is VB6Form Then
            ' A VB6Form is unloaded with justHideIt True.
            Unload6(CType(obj, VB6Form))
        ElseIf TypeOf obj Is Form Then
            ' A plain Windows Forms form is simply closed, without the VB6Form flags or the
            ' exiting check.
            CType(obj, Form).Close()
        ElseIf TypeOf obj Is IVB6DataEnvironment Then
            ' deal with data environments
            VB6Errors.UnsupportedMember("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.", Nothing)
        Else
            VB6Errors.CantUnload(Nothing)
        End If
    End Sub

#End Region

End Module
