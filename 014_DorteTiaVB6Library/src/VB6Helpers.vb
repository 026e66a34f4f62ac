Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Threading

''' <summary>
''' Every member is Shared, so callers use the class name like a module; the only state kept here is
''' the per-thread error fields and the cached en-US culture.
''' </summary>
Public Class VB6Helpers

	''' <summary>
	''' Sentinel text made of readable words followed by a vertical tab and a form feed, so it never
	''' equals text made only of printable characters; being a Const, its value is compiled into
	''' every calling assembly.
	''' </summary>
	Public Const MissingValue As String = "(Missing Value)" & vbVerticalTab & vbFormFeed
	Public Const ADODB_DataTypeEnum_adDBFileTime As Short = 135
	''' <summary>
	''' The literal has its top bit set, so as an Integer it is negative (-2147221504); small
	''' offsets added to it keep the result negative.
	''' </summary>
	Public Const ObjectError As Integer = &H80040000

	' Zero date value (12/30/1899)

	Public Const EmptyDate As Date = #12/30/1899#

	' These values are used to handle null date values in VB6DTPicker

	Public Const VB6DTPicker_MinDate As Date = #1/1/1753#
	Public Const VB6DTPicker_MaxDate As Date = #12/31/9998#

	''' <summary>
	''' ThreadStatic gives each thread its own exception slot, filled by SetError, so an error
	''' recorded on one thread is not visible on another.
	''' </summary>
	<ThreadStatic()>
	Public Shared LastException As Exception
	''' <summary>
	''' Number captured from Err right after SetError throws under On Error Resume Next;
	''' RestoreLastError writes it back into Err and ClearError zeroes it.
	''' </summary>
	<ThreadStatic()>
	Public Shared LastErrorNumber As Integer
	''' <summary>
	''' Description captured alongside LastErrorNumber; within this class only SetError and
	''' ClearError assign either field.
	''' </summary>
	<ThreadStatic()>
	Public Shared LastErrorDescription As String

	''' <summary>
	''' Fixed en-US culture so DateConst reads month/day order the same way whatever the thread
	''' culture is; GetCultureInfo returns a cached read-only instance that all threads can share.
	''' </summary>
	Private Shared USCulture As CultureInfo = CultureInfo.GetCultureInfo("en-US")
	''' <summary>
	''' When False, SetErrorResumeNext rethrows the exception it has just recorded; when True, the
	''' IgnoreError helpers swallow it. Being ThreadStatic, each thread has its own switch.
	''' </summary>
	<ThreadStatic()>
	Public Shared OnErrorResumeNext As Boolean = True

	''' <summary>
	''' Null, Empty and Missing hand out the VB6VariantMethods sentinels; ConvertValueToType tests
	''' Missing with Is, so callers must pass this exact object rather than some equal-looking
	''' value.
	''' </summary>
	Public Shared ReadOnly Property Null As Object
		Get
			Return VB6VariantMethods.Null6
		End Get
	End Property

	Public Shared ReadOnly Property Empty As Object
		Get
			Return VB6VariantMethods.Empty6
		End Get
	End Property

	Public Shared ReadOnly Property Missing As Object
		Get
			Return VB6VariantMethods.Missing6
		End Get
	End Property


	' Replacement for #... constants, mapped to literal DateTime values

	Public Shared Function DateConst(year As Integer, month As Integer, day As Integer) As Date
		' Invalid combinations such as month 13 or day 31 in April throw
		' ArgumentOutOfRangeException; nothing rolls over into the next month or year.
		Return New Date(year, month, day)
	End Function

	''' <summary>
	''' Same strict validation as the three-argument form; seconds default to 0, so DateConst(2000,
	''' 1, 2, 9, 30) is 9:30:00 on January 2, 2000.
	''' </summary>
	Public Shared Function DateConst(year As Integer, month As Integer, day As Integer, hour As Integer, minute As Integer, Optional second As Integer = 0) As Date
		Return New Date(year, month, day, hour, minute, second)
	End Function

	''' <summary>
	''' Parses a literal's text in en-US order and falls back to EmptyDate when parsing fails, so a
	''' bad literal yields the zero date instead of an exception. dateText must not be Nothing,
	''' since Contains is called on it first.
	''' </summary>
	Public Shared Function DateConst(dateText As String) As Date
		' assume the zero date if no date is specified
		If Not dateText.Contains("/") Then
			' A slash is the only test for a date part: "14:30" becomes "12/30/1899 14:30", giving
			' 2:30 PM on EmptyDate's day.
			dateText = "12/30/1899 " & dateText
		End If
		Dim result As Date
		' parse with the US culture (example: 2/3/1950 -> February 3rd)
		If Date.TryParse(dateText, USCulture, DateTimeStyles.None, result) Then
			Return result
		End If
		' Reached for any text TryParse rejects, e.g. "13/45/2000", which therefore returns
		' 12/30/1899, the same value a literal of that date would give.
		Return EmptyDate
	End Function

	''' <summary>
	''' Adds the span to EmptyDate, so hours past 23 roll into later days: TimeConst(25, 0) gives
	''' 12/31/1899 01:00, and negative parts move to earlier days.
	''' </summary>
	Public Shared Function TimeConst(hour As Integer, minute As Integer, Optional second As Integer = 0) As Date
		Return EmptyDate.Add(New TimeSpan(hour, minute, second))
	End Function

	Public Shared Function TimeConst(timeText As String) As Date
		' Always prefixes the zero date, so "08:15:00" parses as 8:15 AM on 12/30/1899; text that
		' DateConst can't parse also ends up as EmptyDate.
		Return DateConst("12/30/1899 " & timeText)
	End Function


	' Invokes early bound and late bound members on any objects, including COM objects

	Public Shared Function Invoke(obj As Object, memberName As String, ParamArray args() As Object) As Object
		' Late-bound read or call: COM wrappers go to Invoke_COM, anything else is resolved by
		' reflection and read or invoked with arguments coerced to the member's parameter types.
		' obj must not be Nothing, because GetType is called on it before any check.
		Dim ty As Type = obj.GetType
		' COM objects skip GetMemberInfo entirely and get automation-style dispatch through
		' CallByName.
		If IsLateBoundComObject(ty) Then
			' special handling for COM objects to emulate automation
			Return Invoke_COM(obj, memberName, args)
		Else
			' A ParamArray call that passes an explicit Nothing array becomes a single Nothing
			' argument; a call with no arguments arrives as an empty array and is left as it is.
			If args Is Nothing Then args = {Nothing}
			' get the correct MemberInfo
			Dim mmb As MemberInfo = GetMemberInfo(ty, memberName, args)
			Dim prop As PropertyInfo = TryCast(mmb, PropertyInfo)
			' The property may be simple or indexed; with no arguments ConvertValuesToTypes
			' returns Nothing, which GetValue accepts as "no index".
			If prop IsNot Nothing Then
				' simple property found
				Return prop.GetValue(obj, ConvertValuesToTypes(args, prop.GetIndexParameters))
			End If
			Dim fld As FieldInfo = TryCast(mmb, FieldInfo)
			' A field ignores args completely; only its current value is returned.
			If fld IsNot Nothing Then
				' simple field found
				Return fld.GetValue(obj)
			End If
			Dim mtd As MethodInfo = TryCast(mmb, MethodInfo)
			' For a method, each argument is converted to its parameter type, omitted optional
			' parameters receive their declared defaults and ParamArray tails are packed into one
			' array by ConvertValuesToTypes.
			If mtd IsNot Nothing Then
				' method or indexed property found
				Return mtd.Invoke(obj, ConvertValuesToTypes(args, mtd.GetParameters))
			ElseIf args.Length > 0 Then
				' this ensures that indexed properties with no index are properly handled
				mtd = TryCast(GetMemberInfo(ty, "get_" & memberName, args), MethodInfo)
				' The fallback looks up the getter get_<name> with the same argument count; it
				' runs only when at least one argument was passed and nothing named memberName
				' could be read or called.
				If mtd IsNot Nothing Then
					Return mtd.Invoke(obj, ConvertValuesToTypes(args, mtd.GetParameters))
				End If
			End If
		End If
		' Reached on the reflection path when nothing readable matched; the message names the
		' member but not the type that was searched.
		Throw New Exception("Member not found: " & memberName)
	End Function

	''' <summary>
	''' Typed wrapper: the untyped result goes through ConvertValue, so a numeric result requested
	''' as Date or Color is translated by ConvertValueToType before the final CType.
	''' </summary>
	Public Shared Function Invoke(Of T)(obj As Object, memberName As String, ParamArray args() As Object) As T
		' simply cast the object (NOTE: we allow this to throw an Exception)
		Dim objValue As Object = Invoke(obj, memberName, args)
		Return ConvertValue(Of T)(objValue)
	End Function

	''' <summary>
	''' Two-step read: Invoke fetches memberName with args, then GetDefaultMember is applied to that
	''' result with no further arguments.
	''' </summary>
	Public Shared Function InvokeGetDefault(obj As Object, memberName As String, ParamArray args() As Object) As Object
		Return GetDefaultMember(Invoke(obj, memberName, args))
	End Function

	''' <summary>
	''' Same two steps, with the final value coerced to T through ConvertValue inside
	''' GetDefaultMember(Of T).
	''' </summary>
	Public Shared Function InvokeGetDefault(Of T)(obj As Object, memberName As String, ParamArray args() As Object) As T
		Return GetDefaultMember(Of T)(Invoke(obj, memberName, args))
	End Function

	''' <summary>
	''' Property get is tried first and only a MissingMemberException leads to a method call, so any
	''' other exception raised by the get propagates unchanged.
	''' </summary>
	Private Shared Function Invoke_COM(obj As Object, memberName As String, ParamArray args() As Object) As Object
		' COM call
		Try
			' first assume it's a property or field
			Return CallByName(obj, memberName, CallType.Get, args)
		Catch ex As MissingMemberException
			' then assume it's a method
			Return CallByName(obj, memberName, CallType.Method, args)
		End Try
	End Function

	' Sets both simple and indexed properties (or public fields)

	Public Shared Sub [Set](obj As Object, memberName As String, ParamArray args() As Object)
		' Late-bound assignment: the value to store is the last element of args and anything
		' before it is an index. obj must not be Nothing, since GetType is called first.
		Dim ty As Type = obj.GetType
		If IsLateBoundComObject(ty) Then
			' COM objects choose between a Set and a Let call in Set_COM, depending on whether the
			' value is an object.
			Set_COM(obj, memberName, args)
			Exit Sub
		End If
		' An explicit Nothing array is treated as assigning Nothing with no index.
		If args Is Nothing Then args = {Nothing}
		' get the correct MemberInfo
		Dim mmb As MemberInfo = GetMemberInfo(ty, memberName, args)
		Dim prop As PropertyInfo = TryCast(mmb, PropertyInfo)
		' Example: Set(obj, "Item", 3, "x") stores "x" with index array {3}; Set(obj, "Name", "x")
		' leaves indexes as Nothing, which SetValue takes as a simple property.
		If prop IsNot Nothing Then
			' indexed property found
			Dim value As Object = args(args.Length - 1)
			Dim indexes() As Object = Nothing
			' Copies every argument except the last into the index array, keeping their order.
			If args.Length > 1 Then
				indexes = New Object(args.Length - 2) {}
				System.Array.Copy(args, 0, indexes, 0, indexes.Length)
			End If
			' The value is coerced to the property type and each index to its index parameter's
			' type before SetValue runs.
			prop.SetValue(obj, ConvertValueToType(value, prop.PropertyType), ConvertValuesToTypes(indexes, prop.GetIndexParameters))
			Exit Sub
		End If
		Dim fld As FieldInfo = TryCast(mmb, FieldInfo)
		' A field takes args(0) as its value, so any further arguments are ignored.
		If fld IsNot Nothing Then
			' simple field found
			fld.SetValue(obj, ConvertValueToType(args(0), fld.FieldType))
			Exit Sub
		End If
		' try getting a method "set_propertyName()"
		Dim mtd As MethodInfo = TryCast(GetMemberInfo(ty, "set_" & memberName, args), MethodInfo)
		' Reached when the name is neither a field nor a property that GetMemberInfo could return
		' but a setter set_<name> exists with as many parameters as arguments; the whole args
		' array, value last, is passed because a property setter takes its indexes before the
		' value.
		If mtd IsNot Nothing Then
			mtd.Invoke(obj, ConvertValuesToTypes(args, mtd.GetParameters))
			Exit Sub
		End If
		' Thrown when no field, property or matching setter is found on the reflection path.
		Throw New Exception("Member not found: " & memberName)
	End Sub

	''' <summary>
	''' CallType.Set corresponds to assigning an object reference and CallType.Let to a plain value
	''' assignment; the choice depends only on IsObject6 applied to the last argument.
	''' </summary>
	Private Shared Sub Set_COM(obj As Object, memberName As String, ParamArray args() As Object)
		' COM call
		If VB6VariantMethods.IsObject6(args(args.Length - 1)) Then
			' property with object value
			CallByName(obj, memberName, CallType.Set, args)
		Else
			' simple property
			CallByName(obj, memberName, CallType.Let, args)
		End If
	End Sub

	''' <summary>
	''' Finds the member to bind: a public instance field declared on ty itself, else the first
	''' simple property, else a method, climbing through base classes short of System.Object.
	''' Matching ignores case, so "caption" finds Caption.
	''' </summary>
	Private Shared Function GetMemberInfo(ty As Type, memberName As String, args() As Object) As MemberInfo
		' try getting a field
		Dim curFlags As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.DeclaredOnly

		' DeclaredOnly restricts each lookup to one level of the hierarchy; the loop supplies the
		' climbing, while this field check runs for ty alone, so inherited fields are not found.
		Dim fld As FieldInfo = ty.GetField(memberName, curFlags)
		If fld IsNot Nothing Then
			Return fld
		End If
		Do
			'try getting a simple property first
			Dim prop As PropertyInfo = ty.GetProperty(memberName, curFlags)
			If prop IsNot Nothing Then
				Return prop
			End If
			'try getting a method or indexed property
			Dim mmbs() As MemberInfo = ty.GetMember(memberName, curFlags)
			' A single method is returned whatever its parameter count; among several, the first
			' whose parameter count equals args.Length wins, in the order GetMember lists them, so
			' overloads differing only in parameter types are not told apart.
			If mmbs IsNot Nothing AndAlso mmbs.Length > 0 Then
				' try best match if there are overloaded methods
				If mmbs.Length = 1 AndAlso TypeOf (mmbs(0)) Is MethodInfo Then Return DirectCast(mmbs(0), MethodInfo)
				For Each mmb As MemberInfo In mmbs
					Dim mtd As MethodInfo = TryCast(mmb, MethodInfo)
					If mtd IsNot Nothing Then
						If mtd.GetParameters.Length = args.Length Then Return mtd
					End If
				Next
			End If
			' Moves to the base class; the loop stops before examining System.Object itself, so
			' members declared only on Object are never returned.
			ty = ty.BaseType
		Loop Until ty Is GetType(Object)
		' Nothing tells Invoke and Set to try their accessor fallback or throw.
		Return Nothing
	End Function

	Private Shared Function IsLateBoundComObject(type As Type) As Boolean
		' Compares the type's full name with the runtime's generic COM wrapper type name; any
		' other type, including strongly typed interop classes, is treated as a managed object.
		Return (type.ToString = "System.__ComObject")
	End Function

	' Converts a value and possibly returns defaultValue if value is Missing
	' Non-convertible values are returned unchanged

	Private Shared Function ConvertValueToType(value As Object, type As Type, Optional defaultValue As Object = Nothing) As Object
		' if the value is Missing return the default value, if any
		If value Is Nothing OrElse value.GetType Is type Then Return value
		' Checks run in this order: Nothing or an exact type match returns the value untouched,
		' then the Missing sentinel (compared by reference) yields defaultValue, then the enum,
		' Color and Date bridges, then the per-type conversions. From ConvertValuesToTypes,
		' defaultValue is ParameterInfo.DefaultValue, which reflection reports as DBNull.Value for
		' parameters without a default.
		If value Is Missing Then Return defaultValue
		' Enums: the value is first made an Integer by this class's CInt (so a Color becomes its
		' OLE value), then its decimal text is parsed; Enum.Parse accepts numbers with no named
		' member, so 2 becomes the member with value 2 or an unnamed 2. Numbers headed for Color
		' or Date and Color or Date values headed for Integer or Double use the OLE color and date
		' helpers.
		If type.IsEnum Then
			' convert the value to any enum type
			value = [CInt](value)
			Return [Enum].Parse(type, value.ToString)
		ElseIf type Is GetType(Drawing.Color) AndAlso IsNumeric(value) Then
			' automatically convert from numeric values
			Return FromOleColor(CInt(value))
		ElseIf type Is GetType(Integer) AndAlso TypeOf (value) Is Drawing.Color Then
			' automatically convert from color values
			Return ToOleColor(CType(value, Drawing.Color))
		ElseIf type Is GetType(Date) AndAlso IsNumeric(value) Then
			' automatically convert from numeric values
			Return DoubleToDate(value)
		ElseIf type Is GetType(Double) AndAlso TypeOf (value) Is Date Then
			' automatically convert from Dates
			Return DateToDouble(value)
		End If

		' convert VB-specific types to corresponding .NET types
		Select Case type.Name
			' Dispatch is on the short type name: Int16, Int32, Single and Byte use VB's intrinsic
			' conversions, which round halves to even (2.5 gives 2) and throw OverflowException
			' when out of range; Boolean, Double, Decimal, String and DateTime go through the
			' VB6Methods replacements.
			Case "Int16" : value = CShort(value)
			Case "Int32" : value = CInt(value)
			Case "Boolean" : value = VB6Methods.CBool6(value)
			Case "Single" : value = CSng(value)
			Case "Double" : value = VB6Methods.CDbl6(value)
			Case "Byte" : value = CByte(value)
			Case "Decimal" : value = VB6Methods.CDec6(value)
			Case "String" : value = VB6Methods.CStr6(value)
			Case "DateTime" : value = VB6Methods.CDate6(value)

			' Object targets receive the value exactly as passed, including the Null and Empty
			' sentinels.
			Case "Object"
				' ok, no type conversion needed

			Case Else
				' Other IConvertible targets such as Int64 or UInt32 go through Convert.ChangeType
				' with the current culture; targets that aren't IConvertible, e.g. class types,
				' keep the value unchanged.
				If GetType(IConvertible).IsAssignableFrom(type) Then
					value = Convert.ChangeType(value, type)
				End If
		End Select
		Return value
	End Function

	''' <summary>
	''' Builds the argument array for a reflected call from the caller's values and the target's
	''' parameters: ordinary parameters are converted one by one, values reaching a ParamArray
	''' parameter are gathered into a single array, and trailing optional parameters that were
	''' omitted get their defaults.
	''' </summary>
	Private Shared Function ConvertValuesToTypes(values() As Object, parInfos() As ParameterInfo) As Object()
		' With parInfos Nothing the values pass through unconverted; with values Nothing, the
		' reflected call receives Nothing as its argument list.
		If values Is Nothing OrElse parInfos Is Nothing Then Return values
		Dim results As New List(Of Object)
		Dim params As List(Of Object) = Nothing
		' loop over values (that might be more than parInfos in ParamArray scenarios)

		Dim parIndex As Integer = 0
		Dim parInfo As ParameterInfo
		' Example for a method (a As Integer, ParamArray rest() As Object) called with {"5", 1,
		' 2}: "5" becomes 5 and parIndex moves to 1; 1 and 2 both meet the ParamArray parameter
		' and go into params; the tail loop adds nothing because params exists; the result is {5,
		' {1, 2}}.
		For i As Integer = 0 To values.Length - 1
			parInfo = parInfos(parIndex)
			' Once the ParamArray parameter is reached parIndex stops advancing, so every later
			' value joins params with its original type and no conversion.
			If Not Attribute.IsDefined(parInfo, GetType(ParamArrayAttribute)) Then
				' convert value to the type needed
				results.Add(ConvertValueToType(values(i), parInfo.ParameterType, parInfo.DefaultValue))
				' move to next parInfo
				parIndex += 1
			Else
				' this loop handles a paramarray parameter
				If params Is Nothing Then params = New List(Of Object)
				params.Add(values(i))
				' NOTE: don't increment parIndex value
			End If
		Next

		' append optional parameters that have been omitted by the caller
		Dim parInfo2 As ParameterInfo
		' Example: for (a As Integer, Optional b As String = "x") called with {1}, the first loop
		' handles a and this loop appends "x", giving {1, "x"}; a required parameter with no value
		' adds nothing, so the array can be shorter than the parameter list.
		Do While parIndex < parInfos.Length
			parInfo2 = parInfos(parIndex)
			parIndex += 1
			' An omitted ParamArray parameter gets a Nothing argument only when no value reached
			' it in the first loop.
			If Attribute.IsDefined(parInfo2, GetType(ParamArrayAttribute)) Then
				' an omitted ParamArray gets a Nothing argument
				If params Is Nothing Then results.Add(Nothing)
			ElseIf parInfo2.IsOptional Then
				' Optional parameter that was missing in the argument list
				' - Use the default value specified in the parameter
				results.Add(parInfo2.DefaultValue)
			End If
		Loop

		' if values is a ParamArray value then append an extra array, which results in an array of array
		If params IsNot Nothing Then
			' The gathered values become one trailing Object() element, since reflection takes a
			' ParamArray argument as a single array; an empty result list is returned as Nothing,
			' which reflection accepts for members without parameters.
			results.Add(params.ToArray)
		End If

		' convert the result List(Of Object) to either an array of objects or Nothing
		Return If(results.Count > 0, results.ToArray, Nothing)
	End Function

#Region " CreateVBExtender "

	''' <summary>
	''' The DirectCast throws InvalidCastException when control is not a
	''' System.ComponentModel.Component.
	''' </summary>
	Public Shared Function CreateVBExtender(control As Object) As VB6VBControlExtender
		Return New VB6VBControlExtender(DirectCast(control, ComponentModel.Component))
	End Function

#End Region

#Region " Conversions between types "

	''' <summary>
	''' Overload choice is made at compile time, so a String-typed Nothing takes this path to
	''' VB6Support while an Object-typed one takes the overload below.
	''' </summary>
	Public Shared Function FixNullString(value As String) As String
		Return VB6Support.FixNullString6(value)
	End Function

	''' <summary>
	''' Nothing becomes "" and anything else its ToString(), so DBNull.Value also yields "" and a
	''' Double yields its current-culture text.
	''' </summary>
	Public Shared Function FixNullString(value As Object) As String
		If value Is Nothing Then value = ""
		Return value.ToString()
	End Function

	''' <summary>
	''' FixNullStringArray, FixNullValue and both FixNullString0 overloads forward to VB6Support
	''' without extra logic.
	''' </summary>
	Public Shared Function FixNullStringArray(array As String()) As String()
		Return VB6Support.FixNullStringArray6(array)
	End Function

	Public Shared Function FixNullValue(value As Object) As Object
		Return VB6Support.FixNullValue6(value)
	End Function

	Public Shared Function FixNullString0(value As String) As String
		Return VB6Support.FixNullString0(value)
	End Function

	Public Shared Function FixNullString0(value As Object) As String
		Return VB6Support.FixNullString0(value)
	End Function


	''' <summary>
	''' All Date-to-Double conversions end in VB6Support.DateToDouble6; the String and Object
	''' overloads first send strings through DateConst, so "10:00" is read as 10 AM on EmptyDate and
	''' unparsable text as EmptyDate itself.
	''' </summary>
	Public Shared Function DateToDouble(value As Date) As Double
		Return VB6Support.DateToDouble6(value)
	End Function

	Public Shared Function DateToDouble(value As String) As Double
		Return VB6Support.DateToDouble6(DateConst(value))
	End Function

	Public Shared Function DateToDouble(value As Object) As Double
		' Strings get DateConst's en-US parsing here; any other value, including Nothing, goes to
		' DateToDouble6 as it is.
		If TypeOf value Is String Then
			Return VB6Support.DateToDouble6(DateConst(DirectCast(value, String)))
		Else
			Return VB6Support.DateToDouble6(value)
		End If
	End Function

	''' <summary>
	''' Rounds the Double through this class's CInt, which rounds halves to even: 2.5 gives 2 while
	''' 3.5 gives 4.
	''' </summary>
	Public Shared Function DateToInt(value As Date) As Integer
		Return [CInt](DateToDouble(value))
	End Function

	Public Shared Function DateToInt(value As String) As Integer
		Return [CInt](DateToDouble(value))
	End Function

	Public Shared Function DateToInt(value As Object) As Integer
		Return [CInt](DateToDouble(value))
	End Function


	''' <summary>
	''' ConvertValueToType relies on the Object overload for its numeric-to-Date bridge.
	''' </summary>
	Public Shared Function DoubleToDate(value As Double) As Date
		Return VB6Support.DoubleToDate6(value)
	End Function

	Public Shared Function DoubleToDate(value As Object) As Date
		Return VB6Support.DoubleToDate6(value)
	End Function


	''' <summary>
	''' Byte/String conversions forward to VB6Support; the Object overloads take Variant-typed
	''' values and the VB6Array overload takes the wrapper type directly.
	''' </summary>
	Public Shared Function StringToByteArray(value As Object) As Byte()
		Return VB6Support.StringToByteArray6(value)
	End Function

	Public Shared Function StringToByteArray(text As String) As Byte()
		Return VB6Support.StringToByteArray6(text)
	End Function

	Public Shared Function ByteArrayToString(value As Object) As String
		Return VB6Support.ByteArrayToString6(value)
	End Function

	Public Shared Function ByteArrayToString(bytes() As Byte) As String
		Return VB6Support.ByteArrayToString6(bytes)
	End Function

	Public Shared Function ByteArrayToString(bytes As VB6Array(Of Byte)) As String
		Return VB6Support.ByteArrayToString6(bytes)
	End Function


	''' <summary>
	''' OLE color conversions forward to VB6Support; ConvertValueToType and this class's CInt rely
	''' on them to bridge Integer and Color.
	''' </summary>
	Public Shared Function FromOleColor(value As Integer) As Color
		Return VB6Support.FromOleColor6(value)
	End Function

	''' <summary>
	''' Reinterprets the bits instead of converting the number: UInteger.MaxValue (all bits set)
	''' becomes -1, while values up to Integer.MaxValue stay the same.
	''' </summary>
	Public Shared Function FromOleColor(value As UInteger) As Color
		Return FromOleColor(BitConverter.ToInt32(BitConverter.GetBytes(value), 0))
	End Function

	Public Shared Function FromOleColor(value As Object) As Color
		Return VB6Support.FromOleColor6(value)
	End Function

	Public Shared Function ToOleColor(value As Color) As Integer
		Return VB6Support.ToOleColor6(value)
	End Function

	Public Shared Function ToOleColor(value As Object) As Integer
		Return VB6Support.ToOleColor6(value)
	End Function


	''' <summary>
	''' CloneCollection and CloneArray forward to VB6Support; the typed array overloads keep element
	''' type and rank in their return type, and deepCloning defaults to False.
	''' </summary>
	Public Shared Function CloneCollection(enumerator As IEnumerable) As IEnumerable
		Return VB6Support.CloneCollection6(enumerator)
	End Function

	Public Shared Function CloneCollection(enumerator As Object) As IEnumerable
		Return VB6Support.CloneCollection6(enumerator)
	End Function


	Public Shared Function CloneArray(Of T)(arr() As T, Optional deepCloning As Boolean = False) As T()
		Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
	End Function

	Public Shared Function CloneArray(Of T)(arr(,) As T, Optional deepCloning As Boolean = False) As T(,)
		Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
	End Function

	Public Shared Function CloneArray(Of T)(arr(,,) As T, Optional deepCloning As Boolean = False) As T(,,)
		Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
	End Function

	Public Shared Function CloneArray(Of T)(arr(,,,) As T, Optional deepCloning As Boolean = False) As T(,,,)
		Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
	End Function

	Public Shared Function CloneArray(Of T)(array As VB6Array(Of T), Optional deepCloning As Boolean = False) As VB6Array(Of T)
		Return VB6Support.CloneArray6(Of T)(array, deepCloning)
	End Function

	Public Shared Function CloneArray(value As Object) As Object
		Return VB6Support.CloneArray6(value)
	End Function


	''' <summary>
	''' InitializeArray overloads require T to have a public parameterless constructor, which lets
	''' the helper construct elements; the bounds overloads pass upper bounds only.
	''' </summary>
	Public Shared Sub InitializeArray(Of T As New)(ByRef array() As T, ubound As Integer)
		VB6Support.InitializeArray6(array, ubound)
	End Sub

	Public Shared Sub InitializeArray(Of T As New)(ByRef array(,) As T, ubound As Integer, ubound2 As Integer)
		VB6Support.InitializeArray6(array, ubound, ubound2)
	End Sub

	Public Shared Sub InitializeArray(Of T As New)(ByRef array(,,) As T, ubound As Integer, ubound2 As Integer, ubound3 As Integer)
		VB6Support.InitializeArray6(array, ubound, ubound2, ubound3)
	End Sub

	Public Shared Sub InitializeArray(Of T As New)(ByRef array() As T)
		VB6Support.InitializeArray6(array)
	End Sub

	Public Shared Sub InitializeArray(Of T As New)(ByRef array(,) As T)
		VB6Support.InitializeArray6(array)
	End Sub

	Public Shared Sub InitializeArray(Of T As New)(ByRef array(,,) As T)
		VB6Support.InitializeArray6(array)
	End Sub

#End Region

#Region " Miscellaneous "

	''' <summary>
	''' Both Div overloads return Double from VB6Support.Div6.
	''' </summary>
	Public Shared Function Div(num1 As Double, num2 As Double) As Double
		Return VB6Support.Div6(num1, num2)
	End Function

	Public Shared Function Div(num1 As Object, num2 As Object) As Double
		Return VB6Support.Div6(num1, num2)
	End Function

	' Font methods (the changed font is returned to the caller)

	Public Shared Function FontChangeName(font As System.Drawing.Font, name As String) As System.Drawing.Font
		' Returns the same reference it was given, not a new Font, after FontChangeName6 has run
		' on it.
		VB6Support.FontChangeName6(font, name)
		Return font
	End Function

	Public Shared Function FontChangeSize(font As System.Drawing.Font, size As Single) As System.Drawing.Font
		VB6Support.FontChangeSize6(font, size)
		Return font
	End Function

	Public Shared Function FontChangeBold(font As System.Drawing.Font, value As Boolean) As System.Drawing.Font
		VB6Support.FontChangeBold6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeItalic(font As System.Drawing.Font, value As Boolean) As System.Drawing.Font
		VB6Support.FontChangeItalic6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeStrikeout(font As System.Drawing.Font, value As Boolean) As System.Drawing.Font
		VB6Support.FontChangeStrikeout6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeUnderline(font As System.Drawing.Font, value As Boolean) As System.Drawing.Font
		VB6Support.FontChangeUnderline6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeGdiCharSet(font As System.Drawing.Font, charset As Byte) As System.Drawing.Font
		VB6Support.FontChangeGdiCharSet6(font, charset)
		Return font
	End Function

	''' <summary>
	''' Object-typed value overloads for Variant arguments; they delegate and return the font
	''' argument in the same way.
	''' </summary>
	Public Shared Function FontChangeName(font As System.Drawing.Font, name As Object) As System.Drawing.Font
		VB6Support.FontChangeName6(font, name)
		Return font
	End Function

	Public Shared Function FontChangeSize(font As System.Drawing.Font, size As Object) As System.Drawing.Font
		VB6Support.FontChangeSize6(font, size)
		Return font
	End Function

	Public Shared Function FontChangeBold(font As System.Drawing.Font, value As Object) As System.Drawing.Font
		VB6Support.FontChangeBold6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeItalic(font As System.Drawing.Font, value As Object) As System.Drawing.Font
		VB6Support.FontChangeItalic6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeStrikeout(font As System.Drawing.Font, value As Object) As System.Drawing.Font
		VB6Support.FontChangeStrikeout6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeUnderline(font As System.Drawing.Font, value As Object) As System.Drawing.Font
		VB6Support.FontChangeUnderline6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeGdiCharSet(font As System.Drawing.Font, charset As Object) As System.Drawing.Font
		VB6Support.FontChangeGdiCharSet6(font, charset)
		Return font
	End Function


	''' <summary>
	''' Fully late-bound forms: font is Object too, and the same Object reference is handed back.
	''' </summary>
	Public Shared Function FontChangeName(font As Object, name As Object) As Object
		VB6Support.FontChangeName6(font, name)
		Return font
	End Function

	Public Shared Function FontChangeSize(font As Object, size As Object) As Object
		VB6Support.FontChangeSize6(font, size)
		Return font
	End Function

	Public Shared Function FontChangeBold(font As Object, value As Object) As Object
		VB6Support.FontChangeBold6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeItalic(font As Object, value As Object) As Object
		VB6Support.FontChangeItalic6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeStrikeout(font As Object, value As Object) As Object
		VB6Support.FontChangeStrikeout6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeUnderline(font As Object, value As Object) As Object
		VB6Support.FontChangeUnderline6(font, value)
		Return font
	End Function

	Public Shared Function FontChangeGdiCharSet(font As Object, charset As Object) As Object
		VB6Support.FontChangeGdiCharSet6(font, charset)
		Return font
	End Function


	<Obsolete("The Font.Weight property isn't supported. This method always returns 400 for regular fonts or 700 for bold fonts.")>
	Public Shared Function GetFontWeight(font As Drawing.Font) As Short
		' Any font whose style includes Bold gives 700, otherwise 400, so Bold Or Italic still
		' yields 700; the choice goes through this class's generic IIf, which converts via
		' ConvertValue.
		Return IIf(Of Short)(CBool(font.Style And FontStyle.Bold), 700S, 400S)
	End Function

	<Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")>
	Public Shared Function SetFontWeight(font As Drawing.Font, value As Short) As System.Drawing.Font
		' The weight rules are applied by SetFontWeightCore; the same font reference comes back.
		VB6Support.SetFontWeightCore(font, value)
		Return font
	End Function

	<Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")>
	Public Shared Function SetFontWeight(font As Drawing.Font, value As Object) As System.Drawing.Font
		' CShort is the intrinsic conversion, so text such as "700" works, while non-numeric text
		' throws InvalidCastException and values above 32767 throw OverflowException before the
		' helper runs.
		VB6Support.SetFontWeightCore(font, CShort(value))
		Return font
	End Function


	''' <summary>
	''' StdDataFormat, StdFont and StdPicture conversions forward to VB6Support; the Object
	''' overloads exist for late-bound callers.
	''' </summary>
	Public Shared Function FromStdDataFormat(comFormat As Object) As VB6StdDataFormat
		Return VB6Support.FromStdDataFormat6(comFormat)
	End Function

	Public Shared Function ToStdDataFormat(netFormat As VB6StdDataFormat) As Object
		Return VB6Support.ToStdDataFormat6(netFormat)
	End Function


	Public Shared Function FromStdFont(font As Object) As System.Drawing.Font
		Return VB6Support.FromStdFont6(font)
	End Function

	Public Shared Function ToStdFont(font As System.Drawing.Font) As Object
		Return VB6Support.ToStdFont6(font)
	End Function

	Public Shared Function ToStdFont(font As Object) As Object
		Return VB6Support.ToStdFont6(font)
	End Function


	''' <summary>
	''' The picture-type, handle, icon and bitmap helpers below all forward their argument unchanged
	''' to VB6Support.
	''' </summary>
	Public Shared Function GetPictureType(image As Drawing.Image) As VBRUN.PictureTypeConstants
		Return VB6Support.GetPictureType6(image)
	End Function

	Public Shared Function GetPictureType(image As Object) As VBRUN.PictureTypeConstants
		Return VB6Support.GetPictureType6(image)
	End Function

	Public Shared Function GetPictureHandle(image As Object) As Integer
		Return VB6Support.GetPictureHandle6(image)
	End Function

	Public Shared Function FromStdPicture(pict As Object) As Drawing.Image
		Return VB6Support.FromStdPicture6(pict)
	End Function

	Public Shared Function ToStdPicture(image As Drawing.Image) As Object
		Return VB6Support.ToStdPicture6(image)
	End Function

	Public Shared Function ToStdPicture(cursor As System.Windows.Forms.Cursor) As Object
		Return VB6Support.ToStdPicture6(cursor)
	End Function

	Public Shared Function ToStdPicture(icon As Drawing.Icon) As Object
		Return VB6Support.ToStdPicture6(icon)
	End Function

	Public Shared Function ToStdPicture(image As Object) As Object
		Return VB6Support.ToStdPicture6(image)
	End Function

	Public Shared Function BitmapToIcon(image As Object) As Drawing.Icon
		Return VB6Support.BitmapToIcon6(image)
	End Function

	Public Shared Function IconToBitmap(image As Object) As Drawing.Bitmap
		Return VB6Support.IconToBitmap6(image)
	End Function


	''' <summary>
	''' The whole ParamArray goes to ReleaseHdc6 as one array, so a call without controls sends an
	''' empty array.
	''' </summary>
	Public Shared Sub ReleaseHdc(ParamArray controls() As Object)
		VB6Support.ReleaseHdc6(controls)
	End Sub

	''' <summary>
	''' These byte-oriented string helpers return Object and forward returnByteArray and the other
	''' arguments unchanged to VB6Support.
	''' </summary>
	Public Shared Function EncodeStr(value As Object, convType As VBA.VbStrConv, Optional localeID As Integer = 0, Optional returnByteArray As Boolean = False) As Object
		Return VB6Support.EncodeStr6(value, convType, localeID, returnByteArray)
	End Function

	Public Shared Function EncodeLeftB(text As Object, length As Integer, Optional returnByteArray As Boolean = False) As Object
		Return VB6Support.EncodeLeftB6(text, length, returnByteArray)
	End Function

	Public Shared Function EncodeRightB(text As Object, length As Integer, Optional returnByteArray As Boolean = False) As Object
		Return VB6Support.EncodeRightB6(text, length, returnByteArray)
	End Function

	Public Shared Function EncodeMidB(text As Object, start As Integer, Optional returnByteArray As Boolean = False) As Object
		Return VB6Support.EncodeMidB6(text, start, returnByteArray)
	End Function

	Public Shared Function EncodeMidB(text As Object, start As Integer, length As Integer, Optional returnByteArray As Boolean = False) As Object
		Return VB6Support.EncodeMidB6(text, start, length, returnByteArray)
	End Function

	Public Shared Function EncodeInputB(number As Integer, filenum As Integer, Optional returnBytes As Boolean = False) As Object
		Return VB6Support.EncodeInputB6(number, filenum, returnBytes)
	End Function

	''' <summary>
	''' forceGC and throwIfNotFound pass through unchanged; throwIfNotFound defaults to True.
	''' </summary>
	Public Shared Function ObjectPtr(obj As Object, Optional forceGC As Boolean = False) As Integer
		Return VB6Support.ObjectPtr6(obj, forceGC)
	End Function

	Public Shared Function ObjectFromPtr(ptr As Integer, Optional throwIfNotFound As Boolean = True) As Object
		Return VB6Support.ObjectFromPtr6(ptr, throwIfNotFound)
	End Function

#End Region

#Region " UI methods "

	''' <summary>
	''' The UI helpers in this region forward to VB6Support without extra logic.
	''' </summary>
	Public Shared Function GetControlsCollection(parent As IVB6ComponentContainer) As VB6ControlCollection
		Return VB6Support.GetControlsCollection(parent)
	End Function

	Public Shared Sub SetTabIndex(control As System.Windows.Forms.Control, newTabIndex As Integer, Optional setFocusNow As Boolean = False)
		VB6Support.SetTabIndex6(control, newTabIndex, setFocusNow)
	End Sub

	Public Shared Sub SetTabIndex(control As Object, newTabIndex As Integer, Optional setFocusNow As Boolean = False)
		VB6Support.SetTabIndex6(control, newTabIndex, setFocusNow)
	End Sub


	Public Shared Sub FreezeControlsFont(container As System.Windows.Forms.Control)
		VB6Support.FreezeControlsFont6(container)
	End Sub


#If SUPPORTS_DAO_DATA Then
	''' <summary>
	''' Compiled only when SUPPORTS_DAO_DATA is defined; the Object overload below is available
	''' either way.
	''' </summary>
	Public Shared Sub UpdateBoundControls(data As VB6Data, Optional raiseRepositionEvent As Boolean = False)
		VB6Support.UpdateBoundControls6(data, raiseRepositionEvent)
	End Sub
#End If

#If SUPPORTS_RDO Then
	''' <summary>
	''' Compiled only when SUPPORTS_RDO is defined.
	''' </summary>
	Public Shared Sub UpdateBoundControls(data As VB6RemoteData, Optional raiseRepositionEvent As Boolean = False)
		VB6Support.UpdateBoundControls6(data, raiseRepositionEvent)
	End Sub
#End If

	''' <summary>
	''' Always-compiled fallback; overload resolution prefers the typed versions when they exist and
	''' the argument's static type matches.
	''' </summary>
	Public Shared Sub UpdateBoundControls(data As Object, Optional raiseRepositionEvent As Boolean = False)
		VB6Support.UpdateBoundControls6(data, raiseRepositionEvent)
	End Sub


	Public Shared Sub ConvertSystemColors(container As System.Windows.Forms.Control)
		VB6Support.ConvertSystemColors6(container)
	End Sub


	Public Shared Function IsRecursiveMethodCall() As Boolean
		Return VB6Support.IsRecursiveMethodCall6()
	End Function


#If SUPPORTS_ADODB Then
	''' <summary>
	''' Both recordset helpers exist only when SUPPORTS_ADODB is defined.
	''' </summary>
	Public Shared Sub SetRecordsetActiveConnection(rsObj As Object, connectionValue As Object)
		VB6Support.SetRecordsetActiveConnection6(rsObj, connectionValue)
	End Sub


	Public Shared Sub SetRecordsetSource(rsObj As Object, sourceValue As Object)
		VB6Support.SetRecordsetSource6(rsObj, sourceValue)
	End Sub
#End If

#End Region

#Region " Extended special methods "

	''' <summary>
	''' Reads and writes go straight to VB6Support.DefaultNullValue6, so an assignment here changes
	''' the value every other caller of that member sees.
	''' </summary>
	Public Shared Property DefaultNullValue() As Object
		Get
			Return VB6Support.DefaultNullValue6
		End Get
		Set(value As Object)
			VB6Support.DefaultNullValue6 = value
		End Set
	End Property

	''' <summary>
	''' Concatenation and the comparisons return Object instead of String or Boolean, leaving the
	''' result type to VB6Support.
	''' </summary>
	Public Shared Function Concat(ParamArray args() As Object) As Object
		Return VB6Support.Concat6(args)
	End Function

	Public Shared Function Equal(value1 As Object, value2 As Object) As Object
		Return VB6Support.Equal6(value1, value2)
	End Function

	Public Shared Function NotEqual(value1 As Object, value2 As Object) As Object
		Return VB6Support.NotEqual6(value1, value2)
	End Function

	Public Shared Function LessThan(value1 As Object, value2 As Object) As Object
		Return VB6Support.LessThan6(value1, value2)
	End Function

	Public Shared Function LessEqual(value1 As Object, value2 As Object) As Object
		Return VB6Support.LessEqual6(value1, value2)
	End Function

	Public Shared Function GreaterThan(value1 As Object, value2 As Object) As Object
		Return VB6Support.GreaterThan6(value1, value2)
	End Function

	Public Shared Function GreaterEqual(value1 As Object, value2 As Object) As Object
		Return VB6Support.GreaterEqual6(value1, value2)
	End Function


	''' <summary>
	''' Read anew from VB6Methods.Timer6 on every access; nothing is cached.
	''' </summary>
	Public Shared ReadOnly Property Timer As Single
		Get
			Return VB6Methods.Timer6()
		End Get
	End Property

	Public Shared Function CVErr(errNumber As Integer) As Object
		Return VB6Methods.CVErr6(errNumber)
	End Function

	''' <summary>
	''' Inside this class, unbracketed CDate still means VB's intrinsic conversion, as in the Date
	''' overload of FileGet; only the bracketed form reaches this member.
	''' </summary>
	Public Shared Function [CDate](expression As Object) As DateTime
		Return VB6Methods.CDate6(expression)
	End Function

	Public Shared Function IsDate(expression As Object) As Boolean
		Return VB6Methods.IsDate6(expression)
	End Function


	''' <summary>
	''' var is passed ByRef, so VB6Methods receives the caller's string variable itself.
	''' </summary>
	Public Shared Sub LSet(ByRef var As String, value As String)
		VB6Methods.LSet6(var, value)
	End Sub

	Public Shared Sub LSet(ByRef var As String, value As Object)
		VB6Methods.LSet6(var, value)
	End Sub

	Public Shared Sub RSet(ByRef var As String, value As String)
		' Calls this class's RSet6 with the String widened to Object, which in turn reaches
		' VB6Methods.RSet6.
		RSet6(var, value)
	End Sub

	Public Shared Sub RSet6(ByRef var As String, value As Object)
		VB6Methods.RSet6(var, value)
	End Sub

	' LSet assignment between structures, which tries copying the data byte per byte
	<Obsolete("The LSet keyword isn't supported for structures. This replacement method attempts to perform the copy but might crash the application."),
		VB6Annotation(WarningID:=VB6WarningID.LSet_Structures)>
	Public Shared Sub LSet(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, source As TSource)
		' dest is passed ByRef so the helper works on the caller's structure variable.
		VB6Methods.LSet6_Safe(dest, source)
	End Sub


	''' <summary>
	''' One overload per static type makes the compiler bind to the matching VB6Methods.Abs6
	''' overload; Boolean maps to Integer, String to Double, and Object covers late-bound values.
	''' </summary>
	Public Shared Function Abs(value As Boolean) As Integer
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As SByte) As SByte
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Int16) As Int16
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Int32) As Int32
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Int64) As Int64
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Single) As Single
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Double) As Double
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Decimal) As Decimal
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As String) As Double
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As VB6Variant) As VB6Variant
		Return VB6Methods.Abs6(value)
	End Function

	Public Shared Function Abs(value As Object) As Object
		Return VB6Methods.Abs6(value)
	End Function


	''' <summary>
	''' Round follows the same per-type pattern; NumDigitsAfterDecimal defaults to 0 and the String
	''' overload returns Double.
	''' </summary>
	Public Shared Function Round(Number As Byte, Optional NumDigitsAfterDecimal As Integer = 0) As Byte
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As Int16, Optional NumDigitsAfterDecimal As Integer = 0) As Int16
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As Int32, Optional NumDigitsAfterDecimal As Integer = 0) As Int32
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As Single, Optional NumDigitsAfterDecimal As Integer = 0) As Single
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As Double, Optional NumDigitsAfterDecimal As Integer = 0) As Double
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As Decimal, Optional NumDigitsAfterDecimal As Integer = 0) As Decimal
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As String, Optional NumDigitsAfterDecimal As Integer = 0) As Double
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As VB6Variant, Optional NumDigitsAfterDecimal As Integer = 0) As VB6Variant
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function

	Public Shared Function Round(Number As Object, Optional NumDigitsAfterDecimal As Integer = 0) As Object
		Return VB6Methods.Round6(Number, NumDigitsAfterDecimal)
	End Function


	''' <summary>
	''' Sign always returns Int64 and Sqrt always returns Double, whatever the input type.
	''' </summary>
	Public Shared Function Sign(value As Object) As Int64
		Return VB6Methods.Sign6(value)
	End Function

	Public Shared Function Sqrt(value As Object) As Double
		Return VB6Methods.Sqrt6(value)
	End Function


	''' <summary>
	''' Separate overloads let Len6 receive the declared type, e.g. Int32 versus Int64 versus
	''' String, instead of a boxed Object; ValueType catches structures and Object is the last
	''' resort.
	''' </summary>
	Public Shared Function Len(value As String) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Char) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Byte) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Boolean) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Int16) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Int32) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Int64) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Single) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Double) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Decimal) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As DateTime) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As StringBuilder6) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As VB6FixedString) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As VB6Variant) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As ValueType) As Integer
		Return VB6Methods.Len6(value)
	End Function

	Public Shared Function Len(value As Object) As Integer
		Return VB6Methods.Len6(value)
	End Function


	''' <summary>
	''' Bracketed because String is a keyword; number and character pass to VB6Methods.String6
	''' unchanged.
	''' </summary>
	Public Shared Function [String](number As Integer, character As Object) As String
		Return VB6Methods.String6(number, character)
	End Function


	''' <summary>
	''' Accepts either the VBA enum or the Microsoft.VisualBasic enum; the second overload casts its
	''' value to VBA.VbStrConv, so a given conversion must have the same numeric value in both
	''' enums.
	''' </summary>
	Public Shared Function StrConv(value As Object, conversion As VBA.VbStrConv, Optional localeID As Integer = 0) As Object
		Return VB6Methods.StrConv6(value, conversion, localeID)
	End Function

	Public Shared Function StrConv(value As Object, conversion As Microsoft.VisualBasic.VbStrConv, Optional localeID As Integer = 0) As Object
		Return VB6Methods.StrConv6(value, CType(conversion, VBA.VbStrConv), localeID)
	End Function


	''' <summary>
	''' All four parameters are forwarded; FirstDayOfWeek and FirstWeekOfYear default to the system
	''' setting.
	''' </summary>
	Public Shared Function Format(Expression As Object, Optional FormatString As String = Nothing, Optional FirstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.System, Optional FirstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.System) As String
		Return VB6Methods.Format6(Expression, FormatString, FirstDayOfWeek, FirstWeekOfYear)
	End Function

	Public Shared Function [Str](value As Object) As String
		Return VB6Methods.Str6(value)
	End Function


	''' <summary>
	''' Defaults to a single-space delimiter, no limit (-1) and binary comparison.
	''' </summary>
	Public Shared Function Split(Expression As String, Optional Delimiter As String = " ", Optional Limit As Integer = -1, Optional Compare As CompareMethod = CompareMethod.Binary) As String()
		Return VB6Methods.Split6(Expression, Delimiter, Limit, Compare)
	End Function


	''' <summary>
	''' PathName is Object so Variant values bind here; the parameterless Dir() below forwards to
	''' the parameterless Dir6.
	''' </summary>
	Public Shared Function Dir(ByVal PathName As Object, Optional ByVal Attributes As FileAttribute = FileAttribute.Normal) As String
		Return VB6Methods.Dir6(PathName, Attributes)
	End Function

	Public Shared Function Dir() As String
		Return VB6Methods.Dir6()
	End Function


	Public Shared Function FileDateTime(PathName As String) As Date
		Return VB6Methods.FileDateTime6(PathName)
	End Function

	Public Shared Function FileDateTime(PathName As Object) As Date
		Return VB6Methods.FileDateTime6(PathName)
	End Function


	''' <summary>
	''' Three overloads cover String, Integer and Object titles; Wait defaults to False.
	''' </summary>
	Public Shared Sub AppActivate(Title As String, Optional Wait As Boolean = False)
		VB6Methods.AppActivate6(Title, Wait)
	End Sub

	Public Shared Sub AppActivate(Title As Integer, Optional Wait As Boolean = False)
		VB6Methods.AppActivate6(Title, Wait)
	End Sub

	Public Shared Sub AppActivate(Title As Object, Optional Wait As Boolean = False)
		VB6Methods.AppActivate6(Title, Wait)
	End Sub


	Public Shared Function VarType(VarName As Object) As VariantType
		Return VB6Methods.VarType6(VarName)
	End Function

	Public Shared Function TypeName(VarName As Object) As String
		Return VB6Methods.TypeName6(VarName)
	End Function

	''' <summary>
	''' The class name and ServerName are forwarded as given, with "" as the default server.
	''' </summary>
	Public Shared Function CreateObject([Class] As String, Optional ServerName As String = "") As Object
		Return VB6Methods.CreateObject6([Class], ServerName)
	End Function

	Public Shared Function CreateObject([Class] As Object, Optional ServerName As String = "") As Object
		Return VB6Methods.CreateObject6([Class], ServerName)
	End Function


	''' <summary>
	''' CType throws InvalidCastException if Array6 returns anything other than an Object() array.
	''' </summary>
	Public Shared Function Array(ParamArray args() As Object) As Object()
		Return CType(VB6Methods.Array6(args), Object())
	End Function

	Public Shared Function IsArray(value As Object) As Boolean
		Return VB6Methods.IsArray6(value)
	End Function

	Public Shared Function IsArray(value As VB6Variant) As Boolean
		Return VB6Methods.IsArray6(value)
	End Function

	''' <summary>
	''' Generic overloads bind to the typed IsArray6 checks for ranks one to three; other values use
	''' the Object or VB6Variant overloads.
	''' </summary>
	Public Shared Function IsArray(Of T)(array() As T) As Boolean
		Return VB6Methods.IsArray6(Of T)(array)
	End Function

	Public Shared Function IsArray(Of T)(array(,) As T) As Boolean
		Return VB6Methods.IsArray6(Of T)(array)
	End Function

	Public Shared Function IsArray(Of T)(array(,,) As T) As Boolean
		Return VB6Methods.IsArray6(Of T)(array)
	End Function


	Public Shared Function IsError(value As Object) As Boolean
		Return VB6Methods.IsError6(value)
	End Function

	Public Shared Function IsNothing(value As Object) As Boolean
		Return VB6Methods.IsNothing6(value)
	End Function

	Public Shared Function IsNumeric(value As Object) As Boolean
		Return VB6Methods.IsNumeric6(value)
	End Function


	''' <summary>
	''' Both debug helpers forward their ParamArray as one array.
	''' </summary>
	Public Shared Sub DebugPrintLine(ParamArray args() As Object)
		VB6Methods.DebugPrintLine6(args)
	End Sub

	Public Shared Sub DebugPrint(ParamArray args() As Object)
		VB6Methods.DebugPrint6(args)
	End Sub


	''' <summary>
	''' MsgBox and InputBox forward to VB6Methods; InputBox positions default to -1.
	''' </summary>
	Public Shared Function MsgBox(Prompt As Object, Optional Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional Title As String = Nothing) As MsgBoxResult
		Return VB6Methods.MsgBox6(Prompt, Buttons, Title)
	End Function

	Public Shared Function InputBox(Prompt As String, Optional Title As String = Nothing, Optional [Default] As String = "", Optional ByVal XPos As Integer = -1, Optional ByVal YPos As Integer = -1) As String
		Return VB6Methods.InputBox6(Prompt, Title, [Default], XPos, YPos)
	End Function

	Public Shared Sub SavePicture(Picture As System.Drawing.Image, FileName As String)
		VB6Methods.SavePicture6(Picture, FileName)
	End Sub

	Public Shared Sub SavePicture(Picture As System.Drawing.Image, FileName As Object)
		VB6Methods.SavePicture6(Picture, FileName)
	End Sub

	''' <summary>
	''' Every LoadPicture argument is an optional Object passed through unchanged.
	''' </summary>
	Public Shared Function LoadPicture(Optional FileName As Object = Nothing, Optional Size As Object = Nothing, Optional ColorDepth As Object = Nothing, Optional X As Object = Nothing, Optional Y As Object = Nothing) As System.Drawing.Image
		Return VB6Methods.LoadPicture6(FileName, Size, ColorDepth, X, Y)
	End Function


	''' <summary>
	''' A plain and a timed overload, both returning the Integer from DoEvents6.
	''' </summary>
	Public Shared Function DoEvents() As Integer
		Return VB6Methods.DoEvents6()
	End Function

	Public Shared Function DoEvents(milliseconds As Integer) As Integer
		Return VB6Methods.DoEvents6(milliseconds)
	End Function

	Public Shared Sub ApplicationExit()
		VB6Methods.ApplicationExit6()
	End Sub


	''' <summary>
	''' App, Printer, Printers, Screen, Forms, Clipboard and Licenses return what VB6Methods
	''' exposes; only Printer can be assigned here.
	''' </summary>
	Public Shared ReadOnly Property App As VB6App
		Get
			Return VB6Methods.App6
		End Get
	End Property


	Public Shared Property Printer As VB6Printer
		Get
			Return VB6Methods.Printer6
		End Get
		Set(value As VB6Printer)
			VB6Methods.Printer6 = value
		End Set
	End Property

	Public Shared ReadOnly Property Printers As VB6Printers
		Get
			Return VB6Methods.Printers6
		End Get
	End Property

	Public Shared ReadOnly Property Screen As VB6Screen
		Get
			Return VB6Methods.Screen6
		End Get
	End Property

	Public Shared ReadOnly Property Forms As VB6Forms
		Get
			Return VB6Methods.Forms6
		End Get
	End Property


	Public Shared ReadOnly Property Clipboard As VB6Clipboard
		Get
			Return VB6Methods.Clipboard6
		End Get
	End Property


	Public Shared ReadOnly Property Licenses As VB6Licenses
		Get
			Return VB6Methods.Licenses6
		End Get
	End Property

	''' <summary>
	''' The form variable is passed ByRef, so Load6 receives the caller's variable itself; T must be
	''' a Form with a parameterless constructor.
	''' </summary>
	Public Shared Sub Load(Of T As {System.Windows.Forms.Form, New})(ByRef form As T)
		VB6Methods.Load6(form)
	End Sub

	Public Shared Sub Unload(form As VB6Form)
		VB6Methods.Unload6(form)
	End Sub

	<Obsolete("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception."),
		VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
	Public Shared Sub Load(dataEnv As IVB6DataEnvironment)
		' Both DataEnvironment overloads only call VB6Errors.UnsupportedMember with the same text
		' as their Obsolete attribute.
		VB6Errors.UnsupportedMember("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.", Nothing)
	End Sub

	<Obsolete("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception."),
		VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)>
	Public Shared Sub Uunload(dataEnv As IVB6DataEnvironment)
		VB6Errors.UnsupportedMember("Load and Unload methods aren't supported for DataEnvironment. The Load6/Unload6 replacement methods simply throw an exception.", Nothing)
	End Sub

	Public Shared Sub Load(ByRef obj As Object)
		VB6Methods.Load6(obj)
	End Sub

	''' <summary>
	''' justHideIt is forwarded to Unload6 unchanged.
	''' </summary>
	Public Shared Sub Unload(form As VB6Form, justHideIt As Boolean)
		VB6Methods.Unload6(form, justHideIt)
	End Sub

	Public Shared Sub Unload(obj As Object)
		VB6Methods.Unload6(obj)
	End Sub

	''' <summary>
	''' Returns the same form after Load6 runs, so it can be used inside an expression; unlike
	''' Load(Of T), the form is passed ByVal.
	''' </summary>
	Public Shared Function LoadForm(Of T As {System.Windows.Forms.Form, New})(form As T) As T
		VB6Methods.Load6(form)
		Return form
	End Function

#End Region

#Region " Arrays "

	''' <summary>
	''' Typed Erase overloads only set the caller's variable to Nothing through ByRef; the array
	''' object itself is untouched, so other references to it still see the old elements.
	''' </summary>
	Public Shared Sub [Erase](Of T)(ByRef arr() As T)
		arr = Nothing
	End Sub

	Public Shared Sub [Erase](Of T)(ByRef arr(,) As T)
		arr = Nothing
	End Sub

	Public Shared Sub [Erase](Of T)(ByRef arr(,,) As T)
		arr = Nothing
	End Sub

	Public Shared Sub [Erase](Of T)(ByRef arr(,,,) As T)
		arr = Nothing
	End Sub

	Public Shared Sub [Erase](Of T)(ByRef arr As VB6Array(Of T))
		arr = Nothing
	End Sub

	''' <summary>
	''' The Object form goes to VB6ArrayMethods.Erase6, since the runtime type is not known here.
	''' </summary>
	Public Shared Sub [Erase](ByRef arr As Object)
		VB6ArrayMethods.Erase6(arr)
	End Sub


	''' <summary>
	''' Redim overloads take a lower and upper bound per dimension and require T As New; the
	''' VB6Array, VB6ArrayNew, VB6Variant and Object forms take a flat bounds ParamArray.
	''' </summary>
	Public Shared Sub [Redim](Of T As New)(ByRef array() As T, lbound As Integer, ubound As Integer)
		VB6ArrayMethods.Redim6(array, lbound, ubound)
	End Sub

	Public Shared Sub [Redim](Of T As New)(ByRef array(,) As T, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer)
		VB6ArrayMethods.Redim6(array, lbound, ubound, lbound2, ubound2)
	End Sub

	Public Shared Sub [Redim](Of T As New)(ByRef array(,,) As T, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer)
		VB6ArrayMethods.Redim6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
	End Sub

	Public Shared Sub [Redim](Of T As New)(ByRef array(,,,) As T, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer, lbound4 As Integer, ubound4 As Integer)
		VB6ArrayMethods.Redim6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
	End Sub

	Public Shared Sub [Redim](Of T)(ByRef array As VB6Array(Of T), ParamArray bounds() As Integer)
		VB6ArrayMethods.Redim6(array, bounds)
	End Sub

	Public Shared Sub [Redim](Of T As New)(ByRef array As VB6ArrayNew(Of T), ParamArray bounds() As Integer)
		VB6ArrayMethods.Redim6(array, bounds)
	End Sub

	Public Shared Sub [Redim](ByRef obj As VB6Variant, ParamArray bounds() As Integer)
		VB6ArrayMethods.Redim6(obj, bounds)
	End Sub

	Public Shared Sub [Redim](ByRef obj As Object, ParamArray bounds() As Integer)
		VB6ArrayMethods.Redim6(obj, bounds)
	End Sub


	''' <summary>
	''' Generic RedimPreserve overloads forward to VB6ArrayMethods; the String overloads that follow
	''' do the work here so that new slots hold "" instead of Nothing.
	''' </summary>
	Public Shared Sub RedimPreserve(Of T As New)(ByRef array() As T, lbound As Integer, ubound As Integer)
		VB6ArrayMethods.RedimPreserve6(array, lbound, ubound)
	End Sub

	Public Shared Sub RedimPreserve(Of T As New)(ByRef array(,) As T, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer)
		VB6ArrayMethods.RedimPreserve6(array, lbound, ubound, lbound2, ubound2)
	End Sub

	Public Shared Sub RedimPreserve(Of T As New)(ByRef array(,,) As T, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer)
		VB6ArrayMethods.RedimPreserve6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
	End Sub

	Public Shared Sub RedimPreserve(Of T As New)(ByRef array(,,,) As T, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer, lbound4 As Integer, ubound4 As Integer)
		VB6ArrayMethods.RedimPreserve6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
	End Sub

	''' <summary>
	''' Resizes a String array while keeping existing items: bounds are validated, the array is
	''' resized to 0..ubound with ReDim Preserve, and only newly added slots are set to "". Example:
	''' ubound 2 resized to ubound 5 fills slots 3 to 5; shrinking to ubound 1 runs no fill loop.
	''' </summary>
	Public Shared Sub RedimPreserve(ByRef array() As String, lbound As Integer, ubound As Integer)
		' validate the array bounds
		VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound})
		' only the new items need to be initialized
		If array IsNot Nothing Then lbound = array.GetUpperBound(0) + 1
		' resize the array
		ReDim Preserve array(ubound)
		' initialize all new items to an empty string
		For i As Integer = lbound To ubound
			' lbound only marks the first index to fill: the resized array always starts at 0, so
			' with a Nothing array and lbound 1, slot 0 stays Nothing while 1 to ubound become "".
			array(i) = ""
		Next
	End Sub

	''' <summary>
	''' Two-dimensional form: the existing first upper bound must equal ubound, otherwise
	''' VB6Errors.SubscriptOutOfRange is called, and only columns past the old second upper bound
	''' are filled.
	''' </summary>
	Public Shared Sub RedimPreserve(ByRef array(,) As String, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer)
		' validate the array bounds
		VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound, lbound2, ubound2})

		' Only upper bounds are compared; the caller's lower bounds play no part in this check.
		If array IsNot Nothing AndAlso array.GetUpperBound(0) <> ubound Then
			' whoaaa, this is not permitted in VB6 (resizing can only be applied to last dimenson)
			VB6Errors.SubscriptOutOfRange(Nothing)
		End If

		' Example: array(3, 1) resized with ubound 3, ubound2 4 and lbound 0 fills columns 2 to 4
		' of rows 0 to 3; rows start at the caller's lbound, not at 0.
		If array IsNot Nothing Then lbound2 = array.GetUpperBound(1) + 1
		' resize the array
		ReDim Preserve array(ubound, ubound2)
		' initialize all new items to an empty string
		For i As Integer = lbound To ubound
			For j As Integer = lbound2 To ubound2
				array(i, j) = ""
			Next
		Next
	End Sub

	''' <summary>
	''' Three-dimensional form: the first two upper bounds must match the existing array, and new
	''' slots are those past the old third upper bound.
	''' </summary>
	Public Shared Sub RedimPreserve(ByRef array(,,) As String, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer)
		' validate the array bounds
		VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound, lbound2, ubound2, lbound3, ubound3})
		If array IsNot Nothing Then
			' Either mismatch calls SubscriptOutOfRange; with a Nothing array no check is made and
			' every slot from the given lower bounds is filled.
			If array.GetUpperBound(0) <> ubound OrElse array.GetUpperBound(1) <> ubound2 Then
				' whoaaa, this is not permitted in VB6 (resizing can only be applied to last dimenson)
				VB6Errors.SubscriptOutOfRange(Nothing)
			End If
		End If
		' Moving lbound3 past the old last index makes the triple loop touch only new slots, e.g.
		' old upper bound 2 and ubound3 4 fill k = 3 and 4.
		If array IsNot Nothing Then lbound3 = array.GetUpperBound(2) + 1
		' resize the array
		ReDim Preserve array(ubound, ubound2, ubound3)
		' initialize all new items to an empty string
		For i As Integer = lbound To ubound
			For j As Integer = lbound2 To ubound2
				For k As Integer = lbound3 To ubound3
					array(i, j, k) = ""
				Next
			Next
		Next
	End Sub

	''' <summary>
	''' Four-dimensional form following the same rule: only the last dimension may change and only
	''' the added slots receive "".
	''' </summary>
	Public Shared Sub RedimPreserve(ByRef array(,,,) As String, lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer, lbound4 As Integer, ubound4 As Integer)
		' validate the array bounds
		VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4})
		If array IsNot Nothing Then
			If array.GetUpperBound(0) <> ubound OrElse array.GetUpperBound(1) <> ubound2 OrElse array.GetUpperBound(2) <> ubound3 Then
				' whoaaa, this is not permitted in VB6 (resizing can only be applied to last dimenson)
				VB6Errors.SubscriptOutOfRange(Nothing)
			End If
		End If
		' Filling starts right after the old fourth upper bound; the three outer loops still start
		' at the caller's lbound, lbound2 and lbound3.
		If array IsNot Nothing Then lbound4 = array.GetUpperBound(3) + 1
		' resize the array
		ReDim Preserve array(ubound, ubound2, ubound3, ubound4)
		' initialize all new items to an empty string
		For i As Integer = lbound To ubound
			For j As Integer = lbound2 To ubound2
				For k As Integer = lbound3 To ubound3
					For l As Integer = lbound4 To ubound4
						array(i, j, k, l) = ""
					Next
				Next
			Next
		Next
	End Sub

	''' <summary>
	''' The wrapper, Variant and Object forms forward the flat bounds list to
	''' VB6ArrayMethods.RedimPreserve6.
	''' </summary>
	Public Shared Sub RedimPreserve(Of T)(ByRef array As VB6Array(Of T), ParamArray bounds() As Integer)
		VB6ArrayMethods.RedimPreserve6(array, bounds)
	End Sub

	Public Shared Sub RedimPreserve(Of T As New)(ByRef array As VB6ArrayNew(Of T), ParamArray bounds() As Integer)
		VB6ArrayMethods.RedimPreserve6(array, bounds)
	End Sub

	Public Shared Sub RedimPreserve(ByRef array As VB6Variant, ParamArray bounds() As Integer)
		VB6ArrayMethods.RedimPreserve6(array, bounds)
	End Sub

	Public Shared Sub RedimPreserve(ByRef obj As Object, ParamArray bounds() As Integer)
		VB6ArrayMethods.RedimPreserve6(obj, bounds)
	End Sub


	''' <summary>
	''' CreateArray builds arrays of rank one to four from a lower and upper bound per dimension; T
	''' As New lets the helper construct elements.
	''' </summary>
	Public Shared Function CreateArray(Of T As New)(lbound As Integer, ubound As Integer) As T()
		Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound)
	End Function

	Public Shared Function CreateArray(Of T As New)(lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer) As T(,)
		Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound, lbound2, ubound2)
	End Function

	Public Shared Function CreateArray(Of T As New)(lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer) As T(,,)
		Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
	End Function

	Public Shared Function CreateArray(Of T As New)(lbound As Integer, ubound As Integer, lbound2 As Integer, ubound2 As Integer, lbound3 As Integer, ubound3 As Integer, lbound4 As Integer, ubound4 As Integer) As T(,,,)
		Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
	End Function


	''' <summary>
	''' ClearArray takes the array ByRef; String arrays have their own overloads, so they bind to
	''' String-specific ClearArray6 versions instead of the generic ones.
	''' </summary>
	Public Shared Sub ClearArray(Of T As New)(ByRef array() As T)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(Of T As New)(ByRef array(,) As T)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(Of T As New)(ByRef array(,,) As T)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(Of T As New)(ByRef array(,,,) As T)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(ByRef array() As String)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(ByRef array(,) As String)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(ByRef array(,,) As String)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(ByRef array(,,,) As String)
		VB6ArrayMethods.ClearArray6(array)
	End Sub

	Public Shared Sub ClearArray(ByRef obj As VB6Variant)
		VB6ArrayMethods.ClearArray6(obj)
	End Sub

	Public Shared Sub ClearArray(ByRef obj As Object)
		VB6ArrayMethods.ClearArray6(obj)
	End Sub


	''' <summary>
	''' rank is 1-based and defaults to the first dimension; arr is Object so any array or wrapper
	''' can be passed.
	''' </summary>
	Public Shared Function LBound(arr As Object, Optional rank As Integer = 1) As Integer
		Return VB6ArrayMethods.LBound6(arr, rank)
	End Function

	Public Shared Function UBound(arr As Object, Optional rank As Integer = 1) As Integer
		Return VB6ArrayMethods.UBound6(arr, rank)
	End Function


	''' <summary>
	''' Transpose helpers for rank two and three; the VB6Array overload returns IEnumerable rather
	''' than a typed array.
	''' </summary>
	Public Shared Function TransposeArray(Of T)(arr(,) As T) As T(,)
		Return VB6ArrayMethods.TransposeArray6(arr)
	End Function

	Public Shared Function TransposeArray(Of T)(arr(,,) As T) As T(,,)
		Return VB6ArrayMethods.TransposeArray6(arr)
	End Function

	Public Shared Function TransposeArray(Of T)(arr As VB6Array(Of T)) As IEnumerable
		Return VB6ArrayMethods.TransposeArray6(arr)
	End Function

#End Region

#Region " File and directories "

	''' <summary>
	''' RecordLength -1 and the Default access and share values are forwarded as given to
	''' VB6FileMethods.FileOpen6.
	''' </summary>
	Public Shared Sub FileOpen(fileNumber As Integer, fileName As String, mode As OpenMode, Optional access As OpenAccess = OpenAccess.Default, Optional share As OpenShare = OpenShare.Default, Optional RecordLength As Integer = -1)
		VB6FileMethods.FileOpen6(fileNumber, fileName, mode, access, share, RecordLength)
	End Sub

	''' <summary>
	''' A call without file numbers passes an empty array.
	''' </summary>
	Public Shared Sub FileClose(ParamArray fileNumbers() As Integer)
		VB6FileMethods.FileClose6(fileNumbers)
	End Sub

	''' <summary>
	''' The number from FreeFile6 is narrowed with CShort, which throws OverflowException above
	''' 32767.
	''' </summary>
	Public Shared Function FreeFile(Optional ByVal rangeNumber As Integer = 0) As Short
		Return CShort(VB6FileMethods.FreeFile6(rangeNumber))
	End Function

	Public Shared Sub FileReset()
		VB6FileMethods.FileReset6()
	End Sub


	''' <summary>
	''' Each typed FileGet boxes the caller's current value into an Object, lets FileGet6 work on
	''' that Object, then converts the result back with VB's intrinsic conversion for the declared
	''' type, CBool here.
	''' </summary>
	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Boolean, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		' The caller's variable changes only through the assignment after the call, not during
		' FileGet6.
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CBool(o)
	End Sub

	''' <summary>
	''' CByte throws OverflowException if the value read lies outside 0 to 255.
	''' </summary>
	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Byte, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CByte(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Char, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CChar(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Short, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CShort(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Integer, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CInt(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Single, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CSng(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Double, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CDbl(o)
	End Sub

	''' <summary>
	''' CDate here is VB's intrinsic conversion, not this class's bracketed CDate wrapper.
	''' </summary>
	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Date, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CDate(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Decimal, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CDec(o)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As String, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = CStr(o)
	End Sub

	''' <summary>
	''' DirectCast throws InvalidCastException if FileGet6 leaves an object of another type in o.
	''' </summary>
	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As IVB6FixedString, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, IVB6FixedString)
	End Sub

	''' <summary>
	''' The generic form keeps the concrete fixed-string type in the caller's variable; DirectCast
	''' to T needs FileGet6 to leave that exact type in o.
	''' </summary>
	Public Shared Overloads Sub FileGet(Of T As IVB6FixedString)(fileNumber As Integer, ByRef value As T, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, T)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As System.Array, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, System.Array)
	End Sub

	''' <summary>
	''' VB6Array and Object values go to FileGet6 directly, without the box-and-convert step.
	''' </summary>
	Public Shared Overloads Sub FileGet(Of T)(fileNumber As Integer, ByRef value As VB6Array(Of T), Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
	End Sub

	Public Shared Overloads Sub FileGet(fileNumber As Integer, ByRef value As Object, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		VB6FileMethods.FileGet6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
	End Sub


	''' <summary>
	''' UDT reads follow the same boxing pattern; T must implement IVB6FileGetPut.
	''' </summary>
	Public Shared Sub FileGetUDT(Of T As IVB6FileGetPut)(fileNumber As Integer, ByRef value As T, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, T)
	End Sub

	''' <summary>
	''' Array reads forward arrayIsDynamic and cast the result back to the caller's rank.
	''' </summary>
	Public Shared Sub FileGetArray(Of T)(fileNumber As Integer, ByRef value() As T, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, T())
	End Sub

	Public Shared Sub FileGetArray(Of T)(fileNumber As Integer, ByRef value(,) As T, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, T(,))
	End Sub

	Public Shared Sub FileGetArray(Of T)(fileNumber As Integer, ByRef value(,,) As T, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Boolean = False, Optional ByVal stringIsFixedLength As Boolean = False)
		Dim o As Object = value
		VB6FileMethods.FileGet6(fileNumber, o, recordNumber, arrayIsDynamic, stringIsFixedLength)
		value = DirectCast(o, T(,,))
	End Sub


	''' <summary>
	''' Reads an Integer through the Integer FileGet overload and converts it to T via CObj then
	''' CType; enumValue serves only to let T be inferred.
	''' </summary>
	Public Shared Function FileGetEnum(Of T)(ByVal fileNumber As Integer, ByVal enumValue As T, Optional ByVal recordNumber As Long = -1) As T
		Dim t1 As Integer
		FileGet(fileNumber, t1, recordNumber)
		Return CType(CObj(t1), T)
	End Function

	''' <summary>
	''' Passes stringIsFixedLength as True; value arrives ByVal, so FileGet updates this local copy,
	''' which is then returned.
	''' </summary>
	Public Shared Function FileGetFixedString(fileNumber As Integer, value As String, Optional recordNumber As Long = -1) As String
		FileGet(fileNumber, value, recordNumber, False, True)
		Return value
	End Function


	''' <summary>
	''' arrayIsDynamic is Object here, unlike the Boolean in FileGet, and is forwarded unchanged.
	''' </summary>
	Public Shared Sub FilePut(fileNumber As Integer, value As Object, Optional ByVal recordNumber As Long = -1, Optional ByVal arrayIsDynamic As Object = False, Optional stringIsFixedLength As Boolean = False)
		VB6FileMethods.FilePut6(fileNumber, value, recordNumber, arrayIsDynamic, stringIsFixedLength)
	End Sub

	''' <summary>
	''' Each FileInput overload passes value ByRef with its declared type, so FileInput6 works on
	''' the caller's variable.
	''' </summary>
	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Boolean)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Byte)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Char)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Date)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Decimal)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Double)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Integer)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Long)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Object)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Short)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As Single)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As String)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As VB6Variant)
		VB6FileMethods.FileInput6(fileNumber, value)
	End Sub

	''' <summary>
	''' FileInputString and FileLineInput return the text read; the dbcsSupport overloads pass that
	''' flag on.
	''' </summary>
	Public Shared Function FileInputString(fileNumber As Integer, charCount As Integer) As String
		Return VB6FileMethods.FileInputString6(fileNumber, charCount)
	End Function

	Public Shared Function FileLineInput(fileNumber As Integer) As String
		Return VB6FileMethods.FileLineInput6(fileNumber)
	End Function

	Public Shared Function FileInputString(fileNumber As Integer, charCount As Integer, dbcsSupport As Boolean) As String
		Return VB6FileMethods.FileInputString6(fileNumber, charCount, dbcsSupport)
	End Function

	Public Shared Sub FileInput(fileNumber As Integer, ByRef value As String, dbcsSupport As Boolean)
		VB6FileMethods.FileInput6(fileNumber, value, dbcsSupport)
	End Sub


	Public Shared Function EOF(fileNumber As Integer) As Boolean
		Return VB6FileMethods.EOF6(fileNumber)
	End Function

	Public Shared Function FileAttr(fileNumber As Integer) As OpenMode
		Return VB6FileMethods.FileAttr6(fileNumber)
	End Function


	Public Shared Sub FileWidth(fileNumber As Integer, recordWidth As Integer)
		VB6FileMethods.FileWidth6(fileNumber, recordWidth)
	End Sub


	''' <summary>
	''' Loc, LOF and FileSeek narrow the Long from VB6FileMethods with CInt, which throws
	''' OverflowException past 2,147,483,647; the 64 variants return the Long unchanged.
	''' </summary>
	Public Shared Function Loc(fileNumber As Integer) As Integer
		Return CInt(VB6FileMethods.Loc6(fileNumber))
	End Function

	Public Shared Function LOF(fileNumber As Integer) As Integer
		Return CInt(VB6FileMethods.LOF6(fileNumber))
	End Function

	''' <summary>
	''' Setting the position takes a Long, so positions past the Integer range can be set even
	''' though the Integer getter can't report them.
	''' </summary>
	Public Shared Sub FileSeek(fileNumber As Integer, position As Long)
		VB6FileMethods.FileSeek6(fileNumber, position)
	End Sub

	Public Shared Function FileSeek(fileNumber As Integer) As Integer
		Return CInt(VB6FileMethods.FileSeek6(fileNumber))
	End Function

	Public Shared Function FileSeek64(fileNumber As Integer) As Long
		Return VB6FileMethods.FileSeek6(fileNumber)
	End Function

	Public Shared Function Loc64(fileNumber As Integer) As Long
		Return VB6FileMethods.Loc6(fileNumber)
	End Function

	Public Shared Function LOF64(fileNumber As Integer) As Long
		Return VB6FileMethods.LOF6(fileNumber)
	End Function


	''' <summary>
	''' The print and write helpers forward their ParamArray as a single array.
	''' </summary>
	Public Shared Sub FilePrint(fileNumber As Integer, ParamArray args() As Object)
		VB6FileMethods.FilePrint6(fileNumber, args)
	End Sub

	Public Shared Sub FilePrintLine(fileNumber As Integer, ParamArray args() As Object)
		VB6FileMethods.FilePrintLine6(fileNumber, args)
	End Sub

	Public Shared Sub FileWrite(fileNumber As Integer, ParamArray args() As Object)
		VB6FileMethods.FileWrite6(fileNumber, args)
	End Sub

	Public Shared Sub FileWriteLine(fileNumber As Integer, ParamArray args As Object())
		VB6FileMethods.FileWriteLine6(fileNumber, args)
	End Sub


	''' <summary>
	''' FileLock and FileUnlock each cover the whole file, a single record, or a record range.
	''' </summary>
	Public Shared Sub FileLock(fileNumber As Integer)
		VB6FileMethods.FileLock6(fileNumber)
	End Sub

	Public Shared Sub FileLock(fileNumber As Integer, record As Long)
		VB6FileMethods.FileLock6(fileNumber, record)
	End Sub

	Public Shared Sub FileLock(fileNumber As Integer, fromRecord As Long, toRecord As Long)
		VB6FileMethods.FileLock6(fileNumber, fromRecord, toRecord)
	End Sub

	Public Shared Sub FileUnlock(fileNumber As Integer)
		VB6FileMethods.FileUnlock6(fileNumber)
	End Sub

	Public Shared Sub FileUnlock(fileNumber As Integer, record As Long)
		VB6FileMethods.FileUnlock6(fileNumber, record)
	End Sub

	Public Shared Sub FileUnlock(fileNumber As Integer, fromRecord As Long, toRecord As Long)
		VB6FileMethods.FileUnlock6(fileNumber, fromRecord, toRecord)
	End Sub


	''' <summary>
	''' Wraps CurDir6 in FixNullString to return a String; the Object overload below returns
	''' CurDir6's result as it is.
	''' </summary>
	Public Shared Function CurDir(Optional Drive As String = "") As String
		Return FixNullString(VB6VariantMethods.CurDir6(Drive))
	End Function

	' Core CurDir function

	Public Shared Function CurDir(Drive As Object) As Object
		Return VB6VariantMethods.CurDir6(Drive)
	End Function

	''' <summary>
	''' Directory and file maintenance calls forward their path arguments unchanged to
	''' VB6FileMethods.
	''' </summary>
	Public Shared Sub ChDir(Path As String)
		VB6FileMethods.ChDir6(Path)
	End Sub

	Public Shared Sub ChDrive(Drive As String)
		VB6FileMethods.ChDrive6(Drive)
	End Sub

	Public Shared Sub FileCopy(Source As String, Destination As String)
		VB6FileMethods.FileCopy6(Source, Destination)
	End Sub

	Public Shared Function FileLen(PathName As String) As Long
		Return VB6FileMethods.FileLen6(PathName)
	End Function

	Public Shared Sub MkDir(Path As String)
		VB6FileMethods.MkDir6(Path)
	End Sub

	Public Shared Sub RmDir(Path As String)
		VB6FileMethods.RmDir6(Path)
	End Sub


	Public Shared Function GetAttr(PathName As String) As FileAttribute
		Return VB6FileMethods.GetAttr6(PathName)
	End Function

	Public Shared Sub SetAttr(PathName As String, Attributes As FileAttribute)
		VB6FileMethods.SetAttr6(PathName, Attributes)
	End Sub

	Public Shared Sub Kill(PathName As String)
		VB6FileMethods.Kill6(PathName)
	End Sub

	''' <summary>
	''' Header helpers for ranks one to four; the Get forms take the array ByRef so the helper can
	''' replace the caller's array.
	''' </summary>
	Public Shared Sub FileGetArrayHeader(Of T)(fileNumber As Integer, ByRef array() As T)
		VB6FileMethods.FileGetArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FileGetArrayHeader(Of T)(fileNumber As Integer, ByRef array(,) As T)
		VB6FileMethods.FileGetArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FileGetArrayHeader(Of T)(fileNumber As Integer, ByRef array(,,) As T)
		VB6FileMethods.FileGetArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FileGetArrayHeader(Of T)(fileNumber As Integer, ByRef array(,,,) As T)
		VB6FileMethods.FileGetArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FilePutArrayHeader(Of T)(fileNumber As Integer, array() As T)
		VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FilePutArrayHeader(Of T)(fileNumber As Integer, array(,) As T)
		VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FilePutArrayHeader(Of T)(fileNumber As Integer, array(,,) As T)
		VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FilePutArrayHeader(Of T)(fileNumber As Integer, array(,,,) As T)
		VB6FileMethods.FilePutArrayHeader6(fileNumber, array)
	End Sub

	Public Shared Sub FileSetEOF(fileNumber As Integer)
		VB6FileMethods.FileSetEOF6(fileNumber)
	End Sub


	''' <summary>
	''' Goes to Microsoft.VisualBasic.FileSystem.Rename directly instead of through VB6FileMethods.
	''' </summary>
	Public Shared Sub Rename(oldName As String, newName As String)
		FileSystem.Rename(oldName, newName)
	End Sub

#End Region

#Region " Variants and optional parameters "

	''' <summary>
	''' The Variant tests forward to VB6VariantMethods; IsMissing takes its argument ByVal as
	''' Object, so the sentinel is compared as passed.
	''' </summary>
	Public Shared Function IsEmpty(expression As Object) As Boolean
		Return VB6VariantMethods.IsEmpty6(expression)
	End Function

	Public Shared Function IsMissing(ByVal ArgName As Object) As Boolean
		Return VB6VariantMethods.IsMissing6(ArgName)
	End Function

	Public Shared Function IsNull(Expression As Object) As Boolean
		Return VB6VariantMethods.IsNull6(Expression)
	End Function

	Public Shared Function IsObject(Expression As Object) As Boolean
		Return VB6VariantMethods.IsObject6(Expression)
	End Function

	''' <summary>
	''' CVar wraps a value in a VB6Variant, while CVarArray returns a plain Object.
	''' </summary>
	Public Shared Function CVar(value As Object) As VB6Variant
		Return VB6VariantMethods.CVar6(value)
	End Function

	Public Shared Function CVarArray(value As Object) As Object
		Return VB6VariantMethods.CVarArray6(value)
	End Function


	''' <summary>
	''' Overloads take one to nine ByRef Objects, plus a final form with ten required and forty
	''' optional ones, so up to fifty values can be fixed in a single call.
	''' </summary>
	Public Shared Sub FixOptionalParameter(ByRef value As Object)
		VB6VariantMethods.FixOptionalParameter6(value)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7, value8)
	End Sub

	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object, ByRef value9 As Object)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7, value8, value9)
	End Sub

	''' <summary>
	''' Omitted optional parameters default to Nothing and are still passed ByRef, so the helper
	''' always receives fifty arguments.
	''' </summary>
	Public Shared Sub FixOptionalParameter(ByRef value As Object, ByRef value2 As Object, ByRef value3 As Object, ByRef value4 As Object, ByRef value5 As Object, ByRef value6 As Object, ByRef value7 As Object, ByRef value8 As Object, ByRef value9 As Object,
										   ByRef value10 As Object,
										   Optional ByRef value11 As Object = Nothing,
										   Optional ByRef value12 As Object = Nothing, Optional ByRef value13 As Object = Nothing, Optional ByRef value14 As Object = Nothing, Optional ByRef value15 As Object = Nothing,
										   Optional ByRef value16 As Object = Nothing, Optional ByRef value17 As Object = Nothing, Optional ByRef value18 As Object = Nothing, Optional ByRef value19 As Object = Nothing, Optional ByRef value20 As Object = Nothing,
										   Optional ByRef value21 As Object = Nothing, Optional ByRef value22 As Object = Nothing, Optional ByRef value23 As Object = Nothing, Optional ByRef value24 As Object = Nothing, Optional ByRef value25 As Object = Nothing,
										   Optional ByRef value26 As Object = Nothing, Optional ByRef value27 As Object = Nothing, Optional ByRef value28 As Object = Nothing, Optional ByRef value29 As Object = Nothing, Optional ByRef value30 As Object = Nothing,
										   Optional ByRef value31 As Object = Nothing, Optional ByRef value32 As Object = Nothing, Optional ByRef value33 As Object = Nothing, Optional ByRef value34 As Object = Nothing, Optional ByRef value35 As Object = Nothing,
										   Optional ByRef value36 As Object = Nothing, Optional ByRef value37 As Object = Nothing, Optional ByRef value38 As Object = Nothing, Optional ByRef value39 As Object = Nothing, Optional ByRef value40 As Object = Nothing,
										   Optional ByRef value41 As Object = Nothing, Optional ByRef value42 As Object = Nothing, Optional ByRef value43 As Object = Nothing, Optional ByRef value44 As Object = Nothing, Optional ByRef value45 As Object = Nothing,
										   Optional ByRef value46 As Object = Nothing, Optional ByRef value47 As Object = Nothing, Optional ByRef value48 As Object = Nothing, Optional ByRef value49 As Object = Nothing, Optional ByRef value50 As Object = Nothing)
		VB6VariantMethods.FixOptionalParameter6(value, value2, value3, value4, value5, value6, value7, value8, value9, value10,
											value11, value12, value13, value14, value15, value16, value17, value18, value19, value20,
											value21, value22, value23, value24, value25, value26, value27, value28, value29, value30,
											value31, value32, value33, value34, value35, value36, value37, value38, value39, value40,
											value41, value42, value43, value44, value45, value46, value47, value48, value49, value50)
	End Sub


	''' <summary>
	''' Overloads take one to twenty pairs of a ByRef Object parameter and the VB6Variant holding
	''' its value, forwarded in the same order.
	''' </summary>
	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant,
				  ByRef par15 As Object, var15 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant,
				  ByRef par15 As Object, var15 As VB6Variant,
				  ByRef par16 As Object, var16 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant,
				  ByRef par15 As Object, var15 As VB6Variant,
				  ByRef par16 As Object, var16 As VB6Variant,
				  ByRef par17 As Object, var17 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant,
				  ByRef par15 As Object, var15 As VB6Variant,
				  ByRef par16 As Object, var16 As VB6Variant,
				  ByRef par17 As Object, var17 As VB6Variant,
				  ByRef par18 As Object, var18 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17, par18, var18)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant,
				  ByRef par15 As Object, var15 As VB6Variant,
				  ByRef par16 As Object, var16 As VB6Variant,
				  ByRef par17 As Object, var17 As VB6Variant,
				  ByRef par18 As Object, var18 As VB6Variant,
				  ByRef par19 As Object, var19 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17, par18, var18, par19, var19)
	End Sub

	Public Shared Sub AssignVariantParameters(ByRef par1 As Object, var1 As VB6Variant,
				  ByRef par2 As Object, var2 As VB6Variant,
				  ByRef par3 As Object, var3 As VB6Variant,
				  ByRef par4 As Object, var4 As VB6Variant,
				  ByRef par5 As Object, var5 As VB6Variant,
				  ByRef par6 As Object, var6 As VB6Variant,
				  ByRef par7 As Object, var7 As VB6Variant,
				  ByRef par8 As Object, var8 As VB6Variant,
				  ByRef par9 As Object, var9 As VB6Variant,
				  ByRef par10 As Object, var10 As VB6Variant,
				  ByRef par11 As Object, var11 As VB6Variant,
				  ByRef par12 As Object, var12 As VB6Variant,
				  ByRef par13 As Object, var13 As VB6Variant,
				  ByRef par14 As Object, var14 As VB6Variant,
				  ByRef par15 As Object, var15 As VB6Variant,
				  ByRef par16 As Object, var16 As VB6Variant,
				  ByRef par17 As Object, var17 As VB6Variant,
				  ByRef par18 As Object, var18 As VB6Variant,
				  ByRef par19 As Object, var19 As VB6Variant,
				  ByRef par20 As Object, var20 As VB6Variant)
		VB6VariantMethods.AssignVariantParameters6(par1, var1, par2, var2, par3, var3, par4, var4, par5, var5, par6, var6, par7, var7, par8, var8, par9, var9, par10, var10, par11, var11, par12, var12, par13, var13, par14, var14, par15, var15, par16, var16, par17, var17, par18, var18, par19, var19, par20, var20)
	End Sub


#End Region

#Region " Special Methods "

	''' <summary>
	''' The longer overload also passes an Assembly and a Process; both forward to
	''' VB6SpecialMethods.InitializeLibrary.
	''' </summary>
	Public Shared Sub InitializeLibrary(openForms As Object, info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo, helpFile As String, helpContextID As Integer, uniqueId As Long)
		VB6SpecialMethods.InitializeLibrary(openForms, info, helpFile, helpContextID, uniqueId)
	End Sub

	Public Shared Sub InitializeLibrary(assembly As Reflection.Assembly, process As Process, openForms As Object, info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo, helpFile As String, helpContextID As Integer, uniqueId As Long)
		VB6SpecialMethods.InitializeLibrary(assembly, process, openForms, info, helpFile, helpContextID, uniqueId)
	End Sub

	''' <summary>
	''' Command arguments arrive as a String ParamArray; the helper's Boolean is returned.
	''' </summary>
	Public Shared Function InitializeFormChaining(ParamArray arguments() As String) As Boolean
		Return VB6SpecialMethods.InitializeFormChaining6(arguments)
	End Function

	''' <summary>
	''' Goes through VB6SpecialMethods, separate from this class's own reflection-based Invoke.
	''' </summary>
	Public Shared Function InvokeMethod(obj As Object, methodName As String, ParamArray arguments() As Object) As Object
		Return VB6SpecialMethods.InvokeMethod6(obj, methodName, arguments)
	End Function

	''' <summary>
	''' obj is passed ByRef and the helper's result is returned.
	''' </summary>
	Public Shared Function AutoNew(Of T As {New})(ByRef obj As T) As T
		Return VB6SpecialMethods.AutoNew6(obj)
	End Function

	''' <summary>
	''' Bracketed because ByVal is a keyword.
	''' </summary>
	Public Shared Function [ByVal](Of T)(obj As T) As T
		Return VB6SpecialMethods.ByVal6(obj)
	End Function

	''' <summary>
	''' obj is passed ByRef so the helper can reset the caller's variable.
	''' </summary>
	Public Shared Sub SetNothing(Of T)(ByRef obj As T)
		VB6SpecialMethods.SetNothing6(obj)
	End Sub


	Public Overloads Shared Function IsTypeOf(obj As Object, type As Type) As Boolean
		Return VB6SpecialMethods.IsTypeOf6(obj, type)
	End Function

	''' <summary>
	''' The raw value from GetDefaultMember6 is coerced to T by ConvertValue, so a Color default
	''' member requested as Integer comes back as its OLE value.
	''' </summary>
	Public Overloads Shared Function GetDefaultMember(Of T)(obj As Object, ParamArray args() As Object) As T
		' this is a special case: we invoke the default member 
		Dim value As Object = VB6SpecialMethods.GetDefaultMember6(obj, args)
		Return ConvertValue(Of T)(value)
	End Function

	Public Overloads Shared Function GetDefaultMember(obj As Object, ParamArray args() As Object) As Object
		Return VB6SpecialMethods.GetDefaultMember6(obj, args)
	End Function

	''' <summary>
	''' Overloads take one to three indexes before the value; the ParamArray form leaves the layout
	''' of args to the helper.
	''' </summary>
	Public Overloads Shared Sub SetDefaultMember(obj As Object, index As Object, value As Object)
		VB6SpecialMethods.SetDefaultMember6(obj, index, value)
	End Sub

	Public Overloads Shared Sub SetDefaultMember(obj As Object, index As Object, index2 As Object, value As Object)
		VB6SpecialMethods.SetDefaultMember6(obj, index, index2, value)
	End Sub

	Public Overloads Shared Sub SetDefaultMember(obj As Object, index As Object, index2 As Object, index3 As Object, value As Object)
		VB6SpecialMethods.SetDefaultMember6(obj, index, index2, index3, value)
	End Sub

	''' <summary>
	''' Only this overload takes obj ByRef.
	''' </summary>
	Public Overloads Shared Sub SetDefaultMember(ByRef obj As Object, ParamArray args() As Object)
		VB6SpecialMethods.SetDefaultMember6(obj, args)
	End Sub

	''' <summary>
	''' T As Class restricts this to arrays of reference types.
	''' </summary>
	Public Shared Function GetParamArray(Of T As Class)(ParamArray args() As T) As T()
		Return VB6SpecialMethods.GetParamArray6(args)
	End Function

	''' <summary>
	''' The helper always receives twenty ByRef slots, arg0 to arg19, whether or not the caller
	''' supplied them.
	''' </summary>
	Public Shared Sub SetParamArray(Of T)(args() As T, Optional ByRef arg0 As T = Nothing, Optional ByRef arg1 As T = Nothing, Optional ByRef arg2 As T = Nothing, Optional ByRef arg3 As T = Nothing, Optional ByRef arg4 As T = Nothing, Optional ByRef arg5 As T = Nothing, Optional ByRef arg6 As T = Nothing, Optional ByRef arg7 As T = Nothing, Optional ByRef arg8 As T = Nothing, Optional ByRef arg9 As T = Nothing, Optional ByRef arg10 As T = Nothing, Optional ByRef arg11 As T = Nothing, Optional ByRef arg12 As T = Nothing, Optional ByRef arg13 As T = Nothing, Optional ByRef arg14 As T = Nothing, Optional ByRef arg15 As T = Nothing, Optional ByRef arg16 As T = Nothing, Optional ByRef arg17 As T = Nothing, Optional ByRef arg18 As T = Nothing, Optional ByRef arg19 As T = Nothing)
		VB6SpecialMethods.SetParamArray6(args, arg0, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10, arg11, arg12, arg13, arg14, arg15, arg16, arg17, arg18, arg19)
	End Sub

	Public Shared ReadOnly Property KeepAliveObjects As List(Of Object)
		Get
			Return VB6SpecialMethods.KeepAliveObjects6
		End Get
	End Property

	''' <summary>
	''' Return labels come off a stack: Pop yields the most recently pushed label, so pushes of 10
	''' then 20 return 20 first.
	''' </summary>
	Public Shared Function GetReturnLabel(returnStack As Stack(Of Integer)) As Integer
		If returnStack.Count = 0 Then ' Return without GoSub
			Throw VB6Error.GetException(New ArgumentException(), 3, "", "", Nothing, Nothing)
		End If
		Return returnStack.Pop()
	End Function

	''' <summary>
	''' One overload takes a window handle and the other a Form.
	''' </summary>
	Public Shared Sub SetAsForegroundWindow(hWnd As Integer)
		VB6SpecialMethods.SetAsForegroundWindow(hWnd)
	End Sub

	Public Shared Sub SetAsForegroundWindow(form As System.Windows.Forms.Form)
		VB6SpecialMethods.SetAsForegroundWindow(form)
	End Sub

#End Region

#Region " Extended error handling methods "

	''' <summary>
	''' Delegate shapes for the IgnoreError helpers: a Boolean condition, a statement with no
	''' result, and an expression yielding Object.
	''' </summary>
	Public Delegate Function IgnoreErrorBoolDelegate() As Boolean
	Public Delegate Sub IgnoreErrorDelegate()
	Public Delegate Function IgnoreErrorExprDelegate() As Object

	''' <summary>
	''' Returns the condition's own value on success and True when an error is swallowed, so an If
	''' guarded this way takes its Then branch. Unlike IgnoreError, no RestoreLastError call
	''' follows.
	''' </summary>
	Public Shared Function IgnoreErrorBool(statement As IgnoreErrorBoolDelegate) As Boolean
		Try
			Return statement()
		Catch ex As Exception
			SetErrorResumeNext(ex)
			Return True
		End Try
	End Function

	''' <summary>
	''' DirectCasts the result to T, so a mismatched boxed type, e.g. an Integer when T is Long,
	''' throws InvalidCastException and is handled like any other error; a swallowed error returns
	''' Nothing, i.e. T's default value.
	''' </summary>
	Public Shared Function IgnoreErrorExpr(Of T)(statement As IgnoreErrorExprDelegate) As T
		Try
			Return DirectCast(statement(), T)
		Catch ex As Exception
			SetErrorResumeNext(ex)
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Same as the previous overload, but a swallowed error returns defaultValue instead of T's
	''' default.
	''' </summary>
	Public Shared Function IgnoreErrorExpr(Of T)(statement As IgnoreErrorExprDelegate, defaultValue As T) As T
		Try
			Return DirectCast(statement(), T)
		Catch ex As Exception
			SetErrorResumeNext(ex)
			Return defaultValue
		End Try
	End Function

	''' <summary>
	''' After the Try, RestoreLastError writes the saved number and description into Err; if no
	''' error occurred, whatever this thread saved earlier (0 and "" after ClearError) is written
	''' instead.
	''' </summary>
	Public Shared Sub IgnoreError(statement As IgnoreErrorDelegate)
		Try
			statement()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try
		RestoreLastError()
	End Sub

	''' <summary>
	''' Each statement has its own Try, so a failure in the first still lets the second run; when
	''' both fail, the second error is the one left in Err.
	''' </summary>
	Public Shared Sub IgnoreError(statement1 As IgnoreErrorDelegate, statement2 As IgnoreErrorDelegate)
		Try
			statement1()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		Try
			statement2()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		RestoreLastError()
	End Sub

	Public Shared Sub IgnoreError(statement1 As IgnoreErrorDelegate, statement2 As IgnoreErrorDelegate, statement3 As IgnoreErrorDelegate)
		Try
			statement1()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		Try
			statement2()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		Try
			statement3()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		RestoreLastError()
	End Sub

	''' <summary>
	''' Four fixed statements plus any number of extra ones, each isolated in its own Try; the last
	''' failing statement determines the saved error.
	''' </summary>
	Public Shared Sub IgnoreError(statement1 As IgnoreErrorDelegate, statement2 As IgnoreErrorDelegate, statement3 As IgnoreErrorDelegate, statement4 As IgnoreErrorDelegate, ParamArray statements() As IgnoreErrorDelegate)
		Try
			statement1()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		Try
			statement2()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		Try
			statement3()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		Try
			statement4()
		Catch ex As Exception
			SetErrorResumeNext(ex)
		End Try

		' Extra statements run in array order under the same per-statement handling.
		For Each statement As IgnoreErrorDelegate In statements
			Try
				statement()
			Catch ex As Exception
				SetErrorResumeNext(ex)
			End Try
		Next

		RestoreLastError()
	End Sub


	''' <summary>
	''' Records the error, then rethrows only when this thread's OnErrorResumeNext is False, in
	''' which case the Catch that called it exits with the exception.
	''' </summary>
	Public Shared Sub SetErrorResumeNext(ex As Exception)
		' setting ErrObject (normally done as a side effect of throwing an unhandled error)
		SetError(ex)
		' if not in "On Error Resume Next" status, throw the received exception anyway
		If Not OnErrorResumeNext Then
			Throw ex
		End If
	End Sub

	''' <summary>
	''' Fills Err from an exception without leaving the method: under the local On Error Resume
	''' Next, the Throw is caught by VB's resume-next handling, which loads Err from the exception
	''' and continues at the next statement, where number and description are copied into the
	''' thread's fields.
	''' </summary>
	Public Shared Sub SetError(ex As Exception)
		LastException = ex
		On Error Resume Next
		' Execution continues past this Throw only because of the On Error Resume Next above;
		' without it, SetError would propagate the exception and never save the number.
		Throw ex

		LastErrorNumber = Err.Number
		LastErrorDescription = Err.Description
	End Sub

	''' <summary>
	''' Clears both Err and the saved copies, so a later RestoreLastError writes 0 and "".
	''' </summary>
	Public Shared Sub ClearError()
		Err.Clear()
		LastErrorNumber = 0
		LastErrorDescription = ""
	End Sub

	' Restores the error number and description saved by SetError into the current Err object
	Private Shared Sub RestoreLastError()
		Err.Number = LastErrorNumber
		Err.Description = LastErrorDescription
	End Sub


#End Region

#Region " Obsolete members and special cases that aren't supported by .NET "

	<Obsolete("The IMEStatus function isn't supported. The IMEStatus6 replacement method always returns 0. In .NET, this functionality is replaced by the DefaultImeMode property of most controls and by the ImeMode enumeration, both in the System.Windows.Forms namespace.")>
	Public Shared Function IMEStatus() As Integer
		Return 0
	End Function

	<Obsolete("The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception.")>
	Public Shared Property Calendar As Integer
		Get
			Return 0 ' vbCalGreg
		End Get
		Set(value As Integer)
			' Assigning 0 is accepted silently; any other value calls VB6Errors.UnsupportedMember.
			If value <> 0 Then VB6Errors.UnsupportedMember(Nothing, "The Calendar property isn't supported. The Calendar6 replacement property always returns 0 (vbCalGreg). Assigning a non-zero value to this property throws an exception.")
		End Set
	End Property


	''' <summary>
	''' AscB, ChrB and both InstrB overloads forward to VB6ObsoleteMethods.
	''' </summary>
	Public Shared Function AscB([String] As String) As Byte
		Return VB6ObsoleteMethods.AscB6([String])
	End Function

	Public Shared Function ChrB(CharCode As Byte) As String
		Return VB6ObsoleteMethods.ChrB6(CharCode)
	End Function


	Public Shared Function InstrB(String1 As String, String2 As String, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		Return VB6ObsoleteMethods.InstrB6(String1, String2, Compare)
	End Function

	Public Shared Function InstrB(Start As Integer, String1 As String, String2 As String, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		Return VB6ObsoleteMethods.InstrB6(Start, String1, String2, Compare)
	End Function


	<Obsolete("The LeftB function isn't supported. The LeftB6 replacement method behaves like Left, except it takes the length in bytes instead of characters.")>
	Public Shared Function LeftB([String] As String, [Length] As Integer) As String
		' Bytes become characters by integer division by 2: LeftB("abcdef", 5) returns
		' Left("abcdef", 2) = "ab", so an odd byte count drops the half character.
		Return Microsoft.VisualBasic.Left([String], [Length] \ 2)
	End Function

	<Obsolete("The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments).")>
	Public Shared Function LenB(Expression As String) As Integer
		' Twice this class's Len of the string, counting two bytes per character.
		Return (Len(Expression) * 2)
	End Function

	<Obsolete("The LenB function isn't supported. The LenB6 replacement method returns twice the number of the characters (if used with string arguments) or delegates to the System.Runtime.InteropServices.Marshal.SizeOf method (if used with Structure arguments).")>
	Public Shared Function LenB(Expression As Object) As Integer
		' Only actual strings take the doubled-length path; Nothing and every other value go to
		' Marshal.SizeOf, which measures the unmanaged size of a structure instance and throws for
		' Nothing.
		If Expression IsNot Nothing AndAlso TypeOf (Expression) Is String Then
			Return (Len(Expression.ToString()) * 2)
		Else
			Return Marshal.SizeOf(Expression)
		End If
	End Function


	<Obsolete("The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters.")>
	Public Shared Function MidB(ByVal [String] As String, ByVal Start As Integer) As String
		' The byte start maps to a character start through (Start + 1) \ 2: bytes 1 and 2 map to
		' character 1, bytes 3 and 4 to character 2.
		Return Microsoft.VisualBasic.Mid([String], (Start + 1) \ 2)
	End Function

	<Obsolete("The MidB function isn't supported. The MidB6 replacement method behaves like Mid, except it takes the start argument in bytes instead of characters.")>
	Public Shared Function MidB(ByVal [String] As String, ByVal Start As Integer, ByVal Length As Integer) As String
		' Same start mapping with the byte length halved: MidB("abcdef", 3, 4) reads Mid("abcdef",
		' 2, 2) = "bc".
		Return Microsoft.VisualBasic.Mid([String], (Start + 1) \ 2, Length \ 2)
	End Function


	<Obsolete("The RightB function isn't supported. The RightB6 replacement method behaves like Right, except it takes the length in bytes instead of characters.")>
	Public Shared Function RightB([String] As String, [Length] As Integer) As String
		' RightB("abcdef", 4) returns the last 2 characters, "ef".
		Return Microsoft.VisualBasic.Right([String], [Length] \ 2)
	End Function


	<Obsolete("The InputB function isn't supported. The InputB6 replacement method behave like InputString, except it takes the length in bytes instead of characters.")>
	Public Shared Function InputB(ByVal Number As Integer, ByVal FileNumber As Integer) As String
		' Reads Number \ 2 characters, so InputB(10, f) reads 5; the arguments are swapped for
		' InputString, which takes the file number first.
		Return Microsoft.VisualBasic.InputString(FileNumber, Number \ 2)
	End Function

	' VarPtr, StrPtr and ObjPtr aren't supported in managed .NET code

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Byte) As Integer
		' Value-type overloads take their variable ByRef and forward to VarPtr_Core; the Object
		' overload takes its argument ByVal.
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As SByte) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Int16) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As UInt16) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Int32) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As UInt32) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Int64) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As UInt64) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Single) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Double) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Decimal) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Date) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr(ByRef var As Char) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core(var)
	End Function

	<Obsolete("The VarPtr function isn't supported. The VarPtr6 replacement method always throws an exception.")>
	Public Shared Function VarPtr([var] As Object) As Integer
		Return VB6ObsoleteMethods.VarPtr_Core([var])
	End Function

	<Obsolete("The StrPtr function isn't supported. The StrPtr6 replacement method always throws an exception.")>
	Public Shared Function StrPtr([var] As String) As Integer
		' StrPtr and ObjPtr forward to their own _Core helpers in VB6ObsoleteMethods.
		Return VB6ObsoleteMethods.StrPtr_Core([var])
	End Function


	<Obsolete("The ObjPtr function isn't supported. The ObjPtr6 replacement method always throws an exception.")>
	Public Shared Function ObjPtr([var] As Object) As Integer
		Return VB6ObsoleteMethods.ObjPtr_Core([var])
	End Function
#End Region

#Region " Conversion methods "

	''' <summary>
	''' Inside each body the unbracketed name is VB's intrinsic conversion, not a recursive call;
	''' only the bracketed form refers to these members.
	''' </summary>
	Public Shared Function [CBool](expression As Object) As Boolean
		Return CBool(expression)
	End Function

	Public Shared Function [CByte](expression As Object) As Byte
		Return CByte(expression)
	End Function

	Public Shared Function [CDec](expression As Object) As Decimal
		Return CDec(expression)
	End Function

	Public Shared Function [CDbl](expression As Object) As Double
		' Unlike its neighbours, CDbl goes through VB6Methods.CDbl6 instead of the intrinsic
		' conversion.
		Return VB6Methods.CDbl6(expression)
	End Function

	Public Shared Function [CShort](expression As Object) As Short
		Return CShort(expression)
	End Function

	' NOTE: Color values are converted to their OLE color value

	Public Shared Function [CInt](expression As Object) As Integer
		' A boxed Color becomes its OLE color Integer; anything else uses the intrinsic CInt,
		' which rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
		If TypeOf (expression) Is Color Then
			Return ToOleColor(DirectCast(expression, Color))
		Else
			Return CInt(expression)
		End If
	End Function

	Public Shared Function [CSng](expression As Object) As Single
		Return CSng(expression)
	End Function

	Public Shared Function [CStr](expression As Object) As String
		Return CStr(expression)
	End Function

	Public Shared Function [CObj](expression As Object) As Object
		Return expression
	End Function


	Public Shared Function ErrorToString(Optional expression As Integer = 0) As String
		Return Microsoft.VisualBasic.ErrorToString(expression)
	End Function


	Public Shared Function Fix(expression As Object) As Integer
		' Fix truncates toward zero before CInt, so -2.7 gives -2; results outside the Integer
		' range throw OverflowException.
		Return CInt(Microsoft.VisualBasic.Fix(expression))
	End Function


	Public Shared Function Hex(expression As Object) As String
		Return Microsoft.VisualBasic.Hex(expression)
	End Function

	Public Shared Function [Int](expression As Object) As Double
		' Int rounds toward negative infinity, so -2.7 gives -3, returned as a Double.
		Return CDbl(Microsoft.VisualBasic.Int(expression))
	End Function

	Public Shared Function Oct(expression As Object) As String
		Return Microsoft.VisualBasic.Oct(expression)
	End Function

	''' <summary>
	''' Val reads the leading numeric part of the text, so "12abc" gives 12.
	''' </summary>
	Public Shared Function Val(expression As Object) As Double
		Return Microsoft.VisualBasic.Val(expression)
	End Function


	Public Shared Function CStrNull(expression As Object) As String
		' DBNull becomes ""; other values go through this class's bracketed CStr, which uses the
		' intrinsic conversion.
		If TypeOf expression Is DBNull Then Return ""
		Return [CStr](expression)
	End Function


	''' <summary>
	''' The inner GetDefaultMember(value) binds to the non-generic ParamArray overload with no
	''' arguments, because T can't be inferred there; ConvertValue then coerces the result to T.
	''' </summary>
	Public Overloads Shared Function GetDefaultMember(Of T)(value As Object) As T
		' this is a special case: we invoke the default member 
		value = GetDefaultMember(value)
		Return ConvertValue(Of T)(value)
	End Function

	Private Shared Function ConvertValue(Of T)(value As Object) As T
		' No default value is passed, so Missing becomes Nothing and CType then gives T's default,
		' e.g. 0 for Integer.
		value = ConvertValueToType(value, GetType(T))
		Return CType(value, T)
	End Function

#End Region

#Region " Date and time "


	Public Shared Property Today As Date
		Get
			' The date and time properties forward to Microsoft.VisualBasic; the Today, TimeOfDay,
			' DateString and TimeString setters change the computer's clock through that runtime.
			Return Microsoft.VisualBasic.Today
		End Get
		Set(value As Date)
			Microsoft.VisualBasic.Today = value
		End Set
	End Property

	Public Shared ReadOnly Property Now As Date
		Get
			Return Microsoft.VisualBasic.Now
		End Get
	End Property

	Public Shared Property TimeOfDay As Date
		Get
			Return Microsoft.VisualBasic.TimeOfDay
		End Get
		Set(value As Date)
			Microsoft.VisualBasic.TimeOfDay = value
		End Set
	End Property

	Public Shared Property DateString() As String
		Get
			Return Microsoft.VisualBasic.DateString
		End Get
		Set(value As String)
			Microsoft.VisualBasic.DateString = value
		End Set
	End Property

	Public Shared Property TimeString As String
		Get
			Return Microsoft.VisualBasic.TimeString
		End Get
		Set(value As String)
			Microsoft.VisualBasic.TimeString = value
		End Set
	End Property


	Public Shared Function DateSerial(Year As Integer, Month As Integer, Day As Integer) As Date
		' DateSerial rolls out-of-range parts over, e.g. month 13 becomes January of the next
		' year, unlike the strict DateConst.
		Return Microsoft.VisualBasic.DateSerial(Year, Month, Day)
	End Function

	Public Shared Function DateValue([Date] As String) As Date
		Return Microsoft.VisualBasic.DateValue([Date])
	End Function


	Public Shared Function Day([Date] As Date) As Short
		' Day, Hour, Minute, Month, Second and Year narrow the runtime's Integer to Short; every
		' possible value fits, as Year is at most 9999.
		Return CShort(Microsoft.VisualBasic.Day([Date]))
	End Function

	Public Shared Function Hour([Time] As Date) As Short
		Return CShort(Microsoft.VisualBasic.Hour([Time]))
	End Function

	Public Shared Function Minute([Time] As Date) As Short
		Return CShort(Microsoft.VisualBasic.Minute([Time]))
	End Function

	Public Shared Function Month([Date] As Date) As Short
		Return CShort(Microsoft.VisualBasic.Month([Date]))
	End Function

	Public Shared Function Second([Time] As Date) As Short
		Return CShort(Microsoft.VisualBasic.Second([Time]))
	End Function


	Public Shared Function TimeSerial(Hour As Integer, Minute As Integer, Second As Integer) As Date
		Return Microsoft.VisualBasic.TimeSerial(Hour, Minute, Second)
	End Function

	Public Shared Function TimeValue([Time] As String) As Date
		Return Microsoft.VisualBasic.TimeValue([Time])
	End Function

	Public Shared Function Weekday([Date] As Date, Optional FirstDayOfWeek As Integer = 1) As Short
		' Goes through VB6Support, with FirstDayOfWeek as a plain Integer defaulting to 1.
		Return VB6Support.Weekday6([Date], FirstDayOfWeek)
	End Function

	Public Shared Function Year([Date] As Date) As Short
		Return CShort(Microsoft.VisualBasic.Year([Date]))
	End Function

	''' <summary>
	''' DateAdd, DateDiff and DatePart each have an enum-interval form and a String-interval form
	''' with Object dates; DateDiff and DatePart default to Sunday and January 1, not the system
	''' setting.
	''' </summary>
	Public Shared Function DateAdd(Interval As DateInterval, Number As Double, DateValue As Date) As Date
		Return VB6VariantMethods.DateAdd6(Interval, Number, DateValue)
	End Function

	Public Shared Function DateAdd(Interval As String, Number As Double, DateValue As Object) As Date
		Return VB6VariantMethods.DateAdd6(Interval, Number, DateValue)
	End Function


	Public Shared Function DateDiff(Interval As DateInterval, Date1 As Date, Date2 As Date, Optional FirstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional FirstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
		Return VB6VariantMethods.DateDiff6(Interval, Date1, Date2, FirstDayOfWeek, FirstWeekOfYear)
	End Function

	Public Shared Function DateDiff(Interval As String, Date1 As Object, Date2 As Object, Optional FirstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional FirstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
		Return VB6VariantMethods.DateDiff6(Interval, Date1, Date2, FirstDayOfWeek, FirstWeekOfYear)
	End Function


	Public Shared Function DatePart(Interval As DateInterval, DateValue As Date, Optional FirstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional firstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Integer
		Return VB6VariantMethods.DatePart6(Interval, DateValue, FirstDayOfWeek, firstWeekOfYear)
	End Function

	Public Shared Function DatePart(Interval As String, DateValue As Object, Optional FirstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional FirstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Integer
		Return VB6VariantMethods.DatePart6(Interval, DateValue, FirstDayOfWeek, FirstWeekOfYear)
	End Function

#End Region

#Region " Financial functions "

	Public Shared Function DDB(Cost As Double, Salvage As Double, life As Double, Period As Double, Optional Factor As Double = 0.0R) As Double
		' The financial functions forward their arguments to Microsoft.VisualBasic unchanged,
		' apart from the two casts noted below.
		Return Microsoft.VisualBasic.DDB(Cost, Salvage, life, Period, Factor)
	End Function

	Public Shared Function FV(Rate As Double, NPer As Double, Pmt As Double, Optional PV As Double = 0.0R, Optional Due As DueDate = DueDate.EndOfPeriod) As Double
		Return Microsoft.VisualBasic.FV(Rate, NPer, Pmt, PV, Due)
	End Function

	Public Shared Function IPmt(Rate As Double, Per As Double, NPer As Double, PV As Double, Optional FV As Double = 0.0R, Optional Due As DueDate = DueDate.EndOfPeriod) As Double
		Return Microsoft.VisualBasic.IPmt(Rate, Per, NPer, PV, FV, Due)
	End Function

	Public Shared Function IRR(ValueArray As Double(), Optional Guess As Double = 0.0R) As Double
		Return Microsoft.VisualBasic.IRR(ValueArray, Guess)
	End Function

	Public Shared Function MIRR(ValueArray As Double(), FinanceRate As Double, ReinvestRate As Double) As Double
		Return Microsoft.VisualBasic.MIRR(ValueArray, FinanceRate, ReinvestRate)
	End Function

	Public Shared Function NPer(Rate As Double, Pmt As Double, PV As Double, Optional FV As Double = 0.0R, Optional Due As Integer = 0) As Double
		' Due is an Integer here and cast to DueDate: 0 is EndOfPeriod and 1 is BegOfPeriod.
		Return Microsoft.VisualBasic.NPer(Rate, Pmt, PV, FV, CType(Due, DueDate))
	End Function

	Public Shared Function NPV(Rate As Double, ValueArray As Double()) As Double
		Return Microsoft.VisualBasic.NPV(Rate, ValueArray)
	End Function

	Public Shared Function Pmt(Rate As Double, NPer As Double, PV As Double, Optional FV As Double = 0.0R, Optional Due As DueDate = DueDate.EndOfPeriod) As Double
		Return Microsoft.VisualBasic.Pmt(Rate, NPer, PV, FV, Due)
	End Function

	Public Shared Function PPmt(Rate As Double, Per As Double, NPer As Double, PV As Double, Optional FV As Double = 0.0R, Optional Due As DueDate = DueDate.EndOfPeriod) As Double
		Return Microsoft.VisualBasic.PPmt(Rate, Per, NPer, PV, FV, Due)
	End Function

	Public Shared Function PV(Rate As Double, NPer As Double, Pmt As Double, Optional FV As Double = 0.0R, Optional Due As DueDate = DueDate.EndOfPeriod) As Double
		Return Microsoft.VisualBasic.PV(Rate, NPer, Pmt, FV, Due)
	End Function

	Public Shared Function Rate(NPer As Double, Pmt As Double, PV As Double, Optional FV As Double = 0.0R, Optional Due As DueDate = DueDate.EndOfPeriod, Optional Guess As Integer = 0) As Double
		' Guess is declared Integer and widened to Double for the runtime, so only whole-number
		' guesses can be passed and the default sends 0.
		Return Microsoft.VisualBasic.Rate(NPer, Pmt, PV, FV, Due, Guess)
	End Function

	Public Shared Function SLN(Cost As Double, Salvage As Double, Life As Double) As Double
		Return Microsoft.VisualBasic.SLN(Cost, Salvage, Life)
	End Function

	Public Shared Function SYD(Cost As Double, Salvage As Double, Life As Double, Period As Double) As Double
		Return Microsoft.VisualBasic.SYD(Cost, Salvage, Life, Period)
	End Function

#End Region

#Region " Information from Visual Basic Runtime Library "

	Public Shared ReadOnly Property Erl As Integer
		Get
			' Erl and Err expose the VB runtime's error state; Err is the object SetError,
			' ClearError and RestoreLastError read and write.
			Return Microsoft.VisualBasic.Erl()
		End Get
	End Property


	Public Shared ReadOnly Property Err As ErrObject
		Get
			Return Microsoft.VisualBasic.Err()
		End Get
	End Property


	Public Shared Function QBColor(Color As Integer) As Integer
		Return Microsoft.VisualBasic.QBColor(Color)
	End Function

	Public Shared Function RGB(Red As Integer, Green As Integer, Blue As Integer) As Integer
		' Returns an Integer color value, not a Drawing.Color.
		Return Microsoft.VisualBasic.RGB(Red, Green, Blue)
	End Function

#End Region

#Region " Interaction with Visual Basic Runtime Library "

	Public Shared Sub Beep()
		Microsoft.VisualBasic.Beep()
	End Sub

	Public Shared Function CallByName([Object] As Object, ProcName As String, callType As CallType, ParamArray Args() As Object) As Object
		' Uses the versioned late binder from Microsoft.VisualBasic.CompilerServices; Invoke_COM
		' and Set_COM reach it through this member.
		Return Microsoft.VisualBasic.CompilerServices.Versioned.CallByName([Object], ProcName, callType, Args)
	End Function

	Public Shared Function Choose(index As Integer, ParamArray choice() As Object) As Object
		' Returns Nothing when index is below 1 or above the number of choices.
		Return Microsoft.VisualBasic.Choose(index, choice)
	End Function

	Public Shared Function Choose(Index As Object, ParamArray Choice() As Object) As Object
		' An Object index goes through the intrinsic CInt, so 1.5 becomes 2, before the Integer
		' overload runs.
		Return Choose(CInt(Index), Choice)
	End Function

	Public Shared Function Command() As String
		Return Microsoft.VisualBasic.Command()
	End Function

	Public Shared Sub DeleteSetting(AppName As String, Optional Section As String = Nothing, Optional Key As String = Nothing)
		' The registry-setting helpers forward to the VB runtime unchanged.
		Microsoft.VisualBasic.DeleteSetting(AppName, Section, Key)
	End Sub

	Public Shared Function Environ(Expression As String) As String
		Return Microsoft.VisualBasic.Environ(Expression)
	End Function

	Public Shared Function GetAllSettings(AppName As String, Section As String) As String(,)
		Return Microsoft.VisualBasic.GetAllSettings(AppName, Section)
	End Function

	Public Shared Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
		Return Microsoft.VisualBasic.GetObject(PathName, [Class])
	End Function

	Public Shared Function GetSetting(AppName As String, Section As String, Key As String, Optional [Default] As String = Nothing) As String
		Return Microsoft.VisualBasic.GetSetting(AppName, Section, Key, [Default])
	End Function


	Public Shared Function IIf(ByVal Expression As Object, ByVal TruePart As Object, ByVal FalsePart As Object) As Object
		' Both parts are evaluated before the call, like any function arguments; Expression is
		' made Boolean by the intrinsic CBool, so "True" and nonzero numbers select TruePart.
		Return Microsoft.VisualBasic.IIf(CBool(Expression), TruePart, FalsePart)
	End Function


	Public Shared Function Partition(Number As Integer, Start As Integer, StopVal As Integer, Interval As Integer) As String
		Return Microsoft.VisualBasic.Partition(Number, Start, StopVal, Interval)
	End Function

	Public Shared Sub SaveSetting(AppName As String, Section As String, Key As String, Setting As String)
		Microsoft.VisualBasic.SaveSetting(AppName, Section, Key, Setting)
	End Sub

	Public Shared Sub SendKeys(keys As String, Optional wait As Boolean = False)
		' Goes through My.Computer.Keyboard; wait defaults to False.
		My.Computer.Keyboard.SendKeys(keys, wait)
	End Sub

	Public Shared Function Shell(PathName As String, Optional WindowStyle As AppWinStyle = AppWinStyle.MinimizedFocus) As Double
		' WindowStyle defaults to MinimizedFocus; the Double returned is the process ID from the
		' runtime's Shell.
		Return Microsoft.VisualBasic.Shell(PathName, WindowStyle)
	End Function

	Public Shared Function Switch(ParamArray args() As Object) As Object
		' The arguments arrive as one array of alternating conditions and values.
		Return Microsoft.VisualBasic.Switch(args)
	End Function

#End Region

#Region " Overloads for generic IIf and Switch functions "

	Public Shared Function IIf(Of T)(ByVal Expression As Boolean, ByVal TruePart As T, ByVal FalsePart As T) As T
		' Both parts are already evaluated; the chosen one is routed through ConvertValue, so
		' ConvertValueToType coerces it before CType.
		Dim result As Object = Microsoft.VisualBasic.IIf(Expression, TruePart, FalsePart)
		Return ConvertValue(Of T)(result)
	End Function

#End Region

#Region " Randomizing "

	Public Shared Sub Randomize()
		' The random helpers use VBMath; Rnd(Double) narrows its argument to Single first.
		VBMath.Randomize()
	End Sub

	Public Shared Sub Randomize(Number As Double)
		VBMath.Randomize(Number)
	End Sub

	Public Shared Function Rnd() As Single
		Return VBMath.Rnd()
	End Function

	Public Shared Function Rnd(Number As Double) As Single
		Return VBMath.Rnd(CSng(Number))
	End Function

#End Region

#Region " String manipulation "

	Public Shared Function Asc([String] As String) As Integer
		Return Microsoft.VisualBasic.Asc([String])
	End Function

	Public Shared Function AscW([String] As String) As Integer
		Return Microsoft.VisualBasic.AscW([String])
	End Function

	Public Shared Function Chr(CharCode As Integer) As String
		' The runtime returns a Char, turned here into a one-character String.
		Return Microsoft.VisualBasic.Chr(CharCode).ToString()
	End Function

	Public Shared Function ChrW(CharCode As Integer) As String
		Return Microsoft.VisualBasic.ChrW(CharCode)
	End Function

	Public Shared Function Filter(SourceArray() As String, Match As String, Optional Include As Boolean = True, Optional Compare As CompareMethod = CompareMethod.Binary) As String()
		Return Microsoft.VisualBasic.Filter(SourceArray, Match, Include, Compare)
	End Function


	Public Shared Function FormatCurrency(Expression As Decimal, Optional NumDigitsAfterDecimal As Integer = -1,
	 Optional IncludeLeadingDigit As TriState = TriState.UseDefault, Optional UseParensForNegativeNumbers As TriState = TriState.UseDefault, Optional GroupDigits As TriState = TriState.UseDefault) As String
		' FormatCurrency, FormatNumber and FormatPercent forward as given; -1 digits and the
		' UseDefault flags leave those choices to regional settings.
		Return Microsoft.VisualBasic.FormatCurrency(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
	End Function


	Public Shared Function FormatDateTime(Expression As Date, Optional NamedFormat As DateFormat = DateFormat.GeneralDate) As String
		Return Microsoft.VisualBasic.FormatDateTime(Expression, NamedFormat)
	End Function


	Public Shared Function FormatNumber(Expression As Double, Optional NumDigitsAfterDecimal As Integer = -1,
										Optional IncludeLeadingDigit As TriState = TriState.UseDefault, Optional UseParensForNegativeNumbers As TriState = TriState.UseDefault, Optional GroupDigits As TriState = TriState.UseDefault) As String
		Return Microsoft.VisualBasic.FormatNumber(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
	End Function


	Public Shared Function FormatPercent(Expression As Double, Optional NumDigitsAfterDecimal As Integer = -1,
										 Optional IncludeLeadingDigit As TriState = TriState.UseDefault, Optional UseParensForNegativeNumbers As TriState = TriState.UseDefault, Optional GroupDigits As TriState = TriState.UseDefault) As String
		Return Microsoft.VisualBasic.FormatPercent(Expression, NumDigitsAfterDecimal, IncludeLeadingDigit, UseParensForNegativeNumbers, GroupDigits)
	End Function


	''' <summary>
	''' Both overloads forward to InStr; Start is 1-based.
	''' </summary>
	Public Shared Function Instr(String1 As String, String2 As String, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		Return Microsoft.VisualBasic.InStr(String1, String2, Compare)
	End Function

	Public Shared Function Instr(Start As Integer, String1 As String, String2 As String, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		Return Microsoft.VisualBasic.InStr(Start, String1, String2, Compare)
	End Function

	Public Shared Function InstrRev(StringCheck As String, StringMatch As String, Optional Start As Integer = -1, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		Return Microsoft.VisualBasic.InStrRev(StringCheck, StringMatch, Start, Compare)
	End Function


	Public Shared Function Join(SourceArray() As String, Optional Delimiter As String = Nothing) As String
		Return Microsoft.VisualBasic.Join(SourceArray, Delimiter)
	End Function


	Public Shared Function LCase([String] As String) As String
		Return Microsoft.VisualBasic.LCase([String])
	End Function


	Public Shared Function Left([String] As String, Length As Integer) As String
		Return Microsoft.VisualBasic.Left([String], Length)
	End Function


	Public Shared Function LTrim([String] As String) As String
		Return Microsoft.VisualBasic.LTrim([String])
	End Function


	Public Shared Function Mid([String] As String, Start As Integer) As String
		Return Microsoft.VisualBasic.Mid([String], Start)
	End Function

	Public Shared Function Mid([String] As String, Start As Integer, Length As Integer) As String
		Return Microsoft.VisualBasic.Mid([String], Start, Length)
	End Function


	Public Shared Function MonthName(Month As Integer, Optional Abbreviate As Boolean = False) As String
		Return Microsoft.VisualBasic.MonthName(Month, Abbreviate)
	End Function


	Public Shared Function Replace(Expression As String, Find As String, ReplaceStr As String, Optional Start As Integer = 1, Optional Count As Integer = -1, Optional Compare As CompareMethod = CompareMethod.Binary) As String
		Return Microsoft.VisualBasic.Replace(Expression, Find, ReplaceStr, Start, Count, Compare)
	End Function


	Public Shared Function Right([String] As String, Length As Integer) As String
		Return Microsoft.VisualBasic.Right([String], Length)
	End Function


	Public Shared Function RTrim([String] As String) As String
		Return Microsoft.VisualBasic.RTrim([String])
	End Function


	Public Shared Function Space(Number As Integer) As String
		Return Microsoft.VisualBasic.Space(Number)
	End Function

	Public Shared Function StrComp(String1 As String, String2 As String, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		Return Microsoft.VisualBasic.StrComp(String1, String2, Compare)
	End Function

	Public Shared Function StrComp(String1 As Object, String2 As Object, Optional Compare As CompareMethod = CompareMethod.Binary) As Integer
		' Each argument goes through FixNullString(Object), so Nothing compares as "" and other
		' values by their ToString() text.
		Return Microsoft.VisualBasic.StrComp(FixNullString(String1), FixNullString(String2), Compare)
	End Function

	Public Shared Function StrReverse(Expression As String) As String
		Return Microsoft.VisualBasic.StrReverse(Expression)
	End Function


	Public Shared Function Trim([String] As String) As String
		Return Microsoft.VisualBasic.Trim([String])
	End Function


	Public Shared Function UCase([String] As String) As String
		Return Microsoft.VisualBasic.UCase([String])
	End Function


	Public Shared Function WeekdayName(Weekday As Integer, Optional Abbreviate As Boolean = False, Optional FirstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.System) As String
		Return Microsoft.VisualBasic.WeekdayName(Weekday, Abbreviate, FirstDayOfWeek)
	End Function

	Public Shared Function SPC(count As Short) As SpcInfo
		Return Microsoft.VisualBasic.FileSystem.SPC(count)
	End Function

	Public Shared Function TAB() As TabInfo
		Return Microsoft.VisualBasic.FileSystem.TAB()
	End Function

	Public Shared Function TAB(count As Short) As TabInfo
		Return Microsoft.VisualBasic.FileSystem.TAB(count)
	End Function

	' Implements the MidSet functionality (to be used in conjunction with the X.Y.Mid set = value construct)
	' The former method handles variables, the latter works also on properties and indexed properties

	Public Shared Function MidSet(variable As String, start As Integer, value As String) As String
		' Strings are immutable, so the Mid statement builds a new string in this local and the
		' caller must use the return value: MidSet("abcdef", 2, "XY") returns "aXYdef".
		Mid(variable, start) = value
		Return variable
	End Function

	Public Shared Function MidSet(variable As String, start As Integer, length As Integer, value As String) As String
		' length caps how many characters are replaced: MidSet("abcdef", 2, 1, "XY") returns
		' "aXcdef".
		Mid(variable, start, length) = value
		Return variable
	End Function


	Public Shared Function [Like](text As String, pattern As String, Optional ignoreCase As Boolean = False) As Boolean
		' With ignoreCase, both text and pattern go through FixNullString and are lowercased with
		' the current culture, so character ranges in the pattern are matched in lower case too;
		' otherwise Like runs on the original strings.
		If ignoreCase Then
			Return FixNullString(text).ToLower Like FixNullString(pattern).ToLower()
		Else
			Return text Like pattern
		End If
	End Function

#End Region

End Class
