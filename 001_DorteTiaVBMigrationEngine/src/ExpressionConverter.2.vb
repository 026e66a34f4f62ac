' Adjusts generated C# expression text and its tracked type name so that operands fit the
' operation being emitted. Most methods take the text and the type name by reference. They wrap
' the text in a cast or a helper call built with OutputCode.FormatCode, then set the type name to
' the converted type so that later steps see it. Enum detection is cached in EnumTypeDict. It
' checks project symbols first and then the types listed in VB6ObjectAttributes.
Imports System.Windows.Forms.Design
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.CompilerServices
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Win32
Imports DorteTia.VBLibrary.Framework
Imports DorteTia.VBLibrary

Partial Public Class ExpressionConverter
#Region "Declarations"
#End Region ' Declarations

#Region "C#"
#Region "Add missing conversions"
	''' <summary>
	''' Both positive and negative results are cached, so each name is resolved at most once.
	''' Built-in C# names and the empty name are settled first, then project type symbols, then
	''' library types.
	''' </summary>
	Function IsEnumTypeNameCS(typename As String) As Boolean
		Dim flg As Boolean = False
		If EnumTypeDict.TryGetValue(typename, flg) Then Return flg

		If IsAnyOf(typename, "", "bool", "byte", "short", "int", "float", "double", "decimal", "string", "DateTime", "object") Then
			EnumTypeDict.Add(typename, False)
			Return False
		End If

		Dim typesym = ProjectItem.FindTypeSymbol(typename, Nothing)
		If typesym IsNot Nothing Then
			flg = typesym.Kind = SymbolKind.Enum
			EnumTypeDict.Add(typename, flg)
			Return flg
		End If

		For Each [type] In VB6ObjectAttributes.Keys
			Dim attr = GetCustomAttribute(Of VB6TranslateAttribute)([type])
			' AndAlso binds tighter than OrElse, so a type whose Name or FullName matches counts
			' even when it has no VB6TranslateAttribute.
			If attr IsNot Nothing AndAlso attr.MemberNameCS = typename OrElse IsAnyOf(typename, [type].Name, [type].FullName) Then
				flg = [type].IsEnum
				EnumTypeDict.Add(typename, flg)
				Return flg
			End If
		Next

		' Names that resolve nowhere are cached as non-enum, so the type scan is not repeated.
		EnumTypeDict.Add(typename, False)
		Return False
	End Function

	Function CoerceBooleanToNumericCS(ByRef text As String, expectedType As String) As String
		' VB's True is -1, so the boolean becomes -1 or 0; for example "a > b" becomes "(a > b ?
		' -1 : 0)". The expected type uses VB names, which CastToTypeCS maps to C# names.
		text = OutputCode.FormatCode("(§0 ? -1 : 0)", text)
		If IsAnyOf(expectedType, "Byte", "Integer") Then text = CastToTypeCS(text, expectedType)
		Return text
	End Function

	''' <summary>
	''' Enum operands are cast to int. A bool is turned into an int unless the other operand is bool
	''' or object. The literals fold directly: "true" becomes "-1" and "false" becomes "0".
	''' </summary>
	Function CoerceEnumToIntCS(ByRef text As String, ByRef resultTypeName As String, Optional otherType As String = "") As String
		If IsEnumTypeNameCS(resultTypeName) Then
			resultTypeName = "int"
			text = $"(int){EmbedInParenthesisIfNecessaryCS(text, False)}"
		ElseIf resultTypeName = "bool" Then
			If Not IsAnyOf(otherType, "bool", "object") Then
				Select Case text
					Case "false"
						text = "0"
					Case "true"
						text = "-1"
					Case Else
						text = OutputCode.FormatCode("§h.CInt(§0)", text)
				End Select
				resultTypeName = "int"
			End If
		End If
		Return text
	End Function

	Function CastToTypeCS(value As String, typeName As String) As String
		typeName = ConvertVB6ToCSharpTypeNameCS(typeName, ProjectItem)
		Dim text = EmbedInParenthesisIfNecessaryCS(value, False)

		' A generic Invoke or InvokeGetDefault call with a single word argument gets its type
		' argument replaced instead of being cast. For example, with typeName int,
		' Invoke<object>(x) becomes Invoke<int>(x).
		Dim m = Regex.Match(text, $"^(?<fn>{VB6HelpersClassName}\.(Invoke|InvokeGetDefault))<(?<type>\w+?)>\((?<arg>\w+)\)$")
		If m.Success Then
			Return OutputCode.FormatCode("§0<§1>(§2)", m.Groups("fn").Value, typeName, m.Groups("arg").Value)
		End If
		Return OutputCode.FormatCode("(§0)§1", typeName, text)
	End Function

	Sub CoerceDecimalToFloatingCS(ByRef argText1 As String, ByRef typeName1 As String)
		If typeName1 = "decimal" Then
			argText1 = OutputCode.FormatCode("(double)§0", EmbedInParenthesisIfNecessaryCS(argText1, False))
			typeName1 = "double"
		End If
	End Sub

	''' <summary>
	''' For + and -, decimal wins: the float or double operand is cast to decimal. For every other
	''' operator, the decimal operand is cast to double. Exit Sub ensures only the first matching
	''' rule applies.
	''' </summary>
	Sub CoerceDecimalToFloatingCS(ByRef argText1 As String, ByRef typeName1 As String,
								  ByRef argText2 As String, ByRef typeName2 As String, keyword As String)
		If IsAnyOf(keyword, "+", "-") Then
			If typeName1 = "decimal" AndAlso IsAnyOf(typeName2, "float", "double") Then
				argText2 = OutputCode.FormatCode("(decimal)§0", EmbedInParenthesisIfNecessaryCS(argText2, False)) : typeName2 = "decimal" : Exit Sub
			End If
			If typeName2 = "decimal" AndAlso IsAnyOf(typeName1, "float", "double") Then
				argText1 = OutputCode.FormatCode("(decimal)§0", EmbedInParenthesisIfNecessaryCS(argText1, False)) : typeName1 = "decimal" : Exit Sub
			End If
		End If

		If typeName1 = "decimal" AndAlso IsAnyOf(typeName2, "float", "double") Then
			argText1 = OutputCode.FormatCode("(double)§0", EmbedInParenthesisIfNecessaryCS(argText1, False)) : typeName1 = "double" : Exit Sub
		End If
		If typeName2 = "decimal" AndAlso IsAnyOf(typeName1, "float", "double") Then
			argText2 = OutputCode.FormatCode("(double)§0", EmbedInParenthesisIfNecessaryCS(argText2, False)) : typeName2 = "double"
		End If
	End Sub

	''' <summary>
	''' Only string, object or dynamic operands are touched. Comparisons where the result type is
	''' string, object or dynamic are left alone. Decimal + and - use CDec, a bool result uses
	''' CBool, and everything else uses CDbl.
	''' </summary>
	Sub CoerceStringToNumberCS(ByRef argText As String, ByRef typeName As String, resTypeName As String, Optional keyword As String = "")
		If Not IsAnyOf(typeName, "string", "object", "dynamic") Then Exit Sub
		If IsAnyOf(resTypeName, "string", "object", "dynamic") AndAlso IsAnyOf(keyword, "==", "!=", ">", ">=", "<", "<=") Then Exit Sub
		If resTypeName = "decimal" AndAlso IsAnyOf(keyword, "+", "-") Then
			argText = OutputCode.FormatCode("§h.CDec(§0)", argText)
			typeName = "decimal" : Exit Sub
		End If
		If resTypeName = "bool" Then
			argText = OutputCode.FormatCode("§h.CBool(§0)", argText)
			typeName = "bool"
		Else
			argText = OutputCode.FormatCode("§h.CDbl(§0)", argText)
			typeName = "double"
		End If
	End Sub

	''' <summary>
	''' Acts only when the first operand is DateTime and the second is not. A string partner is
	''' converted to a date so both sides are dates; otherwise the date becomes a double. When the
	''' optional arguments are omitted, typeName2 is empty, so the date becomes a double.
	''' </summary>
	Sub CoerceDateToNumberCS(ByRef argText1 As String, ByRef typeName1 As String, Optional ByRef argText2 As String = "", Optional ByRef typeName2 As String = "")
		If typeName1 = "DateTime" AndAlso typeName2 <> "DateTime" Then
			If typeName2 = "string" Then
				argText2 = OutputCode.FormatCode("§h.CDate(§0)", argText2) : typeName2 = "DateTime"
			Else
				argText1 = OutputCode.FormatCode("§h.DateToDouble(§0)", argText1) : typeName1 = "double"
			End If
		End If
	End Sub

	''' <summary>
	''' Floating types use the code generator's conversion. Strings and dates use helper calls with
	''' their outer parentheses dropped. Other types are left unchanged.
	''' </summary>
	Sub CoerceFloatingToIntCS(ByRef text As String, ByRef typeName As String)
		If IsAnyOf(typeName, "float", "double", "decimal") Then
			text = CodeGenerator.GenerateConversionCS("int", text, Nothing)
			typeName = "int"
		ElseIf IsAnyOf(typeName, "string") Then
			text = OutputCode.FormatCode("§h.CInt(§0)", DropParenthesisCS(text))
			typeName = "int"
		ElseIf typeName = "DateTime" Then
			text = OutputCode.FormatCode("§h.DateToInt(§0)", DropParenthesisCS(text))
			typeName = "int"
		End If
	End Sub

	Sub CoerceToStringCS(ByRef text As String, ByRef typeName As String)
		If Not IsAnyOf(typeName, "string", "dynamic") Then
			text = CodeGenerator.GenerateConversionCS("string", text, Nothing)
			typeName = "string"
		End If
	End Sub

	Sub CoerceObjectValueCS(ByRef argText As String, ByRef typeName As String, Optional resTypeName As String = "double", Optional keyword As String = "")
		' Runs only for object, or for dynamic text that DynamicMustBeConverted flags.
		If typeName <> "object" AndAlso (typeName <> "dynamic" OrElse Not DynamicMustBeConverted(argText)) Then Exit Sub

		If resTypeName = "object" Then
			' An object result becomes int for the \ and | operators and double otherwise. A
			' string result stays string only for & and comparisons.
			resTypeName = IIF(IsAnyOf(keyword, "\", "|"), "int", "double")
		ElseIf resTypeName = "string" Then
			resTypeName = IIF(IsAnyOf(keyword, "&", "==", "!=", "<", "<=", ">", ">="), "string", "double")
		ElseIf IsEnumTypeNameCS(resTypeName) Then
			resTypeName = "int"
		End If
		Dim text = argText

		' byte and short widen to int, and float widens to double.
		Select Case resTypeName
			Case "byte", "short", "int"
				typeName = "int"
			Case "float", "double"
				typeName = "double"
			Case Else
				typeName = resTypeName
		End Select

		argText = CodeGenerator.GenerateConversionCS(typeName, argText, Nothing)

		' The match runs on the text from before the conversion. For a matching helper call with a
		' primitive target, the type argument is injected instead of wrapping the call.
		Dim m = Regex.Match(text, $"^(?<fn>{VB6HelpersClassName}\.(Invoke|InvokeGetDefault|GetDefaultMember))(?<arg>\(.+\))")
		If m.Success AndAlso IsAnyOf(typeName, "bool", "byte", "short", "int", "float", "double", "decimal", "string", "DateTime") Then
			argText = OutputCode.FormatCode("§0<§1>§2", m.Groups("fn").Value, typeName, m.Groups("arg").Value)
		End If
	End Sub

	Sub CoerceSpecialTypes(ByRef argText As String, arg As VBArgument, ByRef argType As String)
		' OLE_COLOR and Color operands are passed through ToOleColor and tracked as int.
		Dim sym As VBSymbol = arg.GetRightmostOperand(Nothing).Symbol
		If sym.TypeName = "OLE_COLOR" OrElse sym.NetType Is GetType(Color) Then
			argText = WrapArgumentText("§h.ToOleColor", argText, Nothing, "")
			argType = "int"
		End If
	End Sub

#End Region ' Add missing conversions
#End Region ' C#

End Class
