' Converts parsed VB6 expression pieces into VB.NET source text: literals, type names,
' Is-operands, method argument lists and assignment values, with C# variants delegated to the *CS
' methods wherever UseCSharp is set. ConvertMethodArguments walks each argument of a call, maps it
' to a parameter and passes it through ConvertAssignmentValue. ConvertAssignmentValue reduces both
' sides to comparable type keys and picks one wrapper or suffix. Wrappers are built by
' WrapArgumentText. CanBePassedByReference decides which emitted texts still name a writable
' location, and that answer steers ByVal6 wrapping and the by-reference warnings.
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary

Partial Public Class ExpressionConverter

	''' <summary>
	''' Delegates to ConvertSymbolType, asking for the full type name, and forwards whether the text
	''' will follow a New keyword.
	''' </summary>
	Private Function ConvertTypeArgument(ByVal arg As VBArgument, Optional ByVal followsNewOperator As Boolean = False) As String

		'when referring to a type name (e.g. in a VarType comparison), we need to use the full type name.
		Return CodeGenerator.ConvertSymbolType(arg.Symbol, True, followsNewOperator, False)

	End Function

	Private Function ConvertIsArguments(ByVal opName As String, ByVal arg1 As VBArgument, ByVal arg2 As VBArgument) As String

		'resolve types for is-test
		arg1.Symbol.EvalTypeSymbol(ProjectItem)

		Dim argText1 As String = ConvertArgument(arg1, ArgumentKind.Object, Nothing, Nothing)
		Dim argText2 As String = ConvertArgument(arg2, ArgumentKind.Object, Nothing, Nothing)

		'when using an operator with a VB6 variant, we need to append the value suffix...
		If arg1.GetRightmostOperand(Nothing).Symbol.IsVB6Variant AndAlso Not arg1.GetRightmostOperand(Nothing).IsArray(Nothing) Then
			TranslateHelpers.AppendValueSuffix(argText1)
		End If
		If arg2.GetRightmostOperand(Nothing).Symbol.IsVB6Variant AndAlso Not arg2.GetRightmostOperand(Nothing).IsArray(Nothing) Then
			TranslateHelpers.AppendValueSuffix(argText2)
		End If

		'safety net for graphic numeric values
		argText2 = Regex.Replace(argText2, "^GetPictureHandle6\((?<arg>.+)\)$", "${arg}")

		' Produces the left text, the operator name and the right text separated by single spaces.
		Return OutputCode.FormatCode("§0 §1 §2", argText1, opName, argText2)

	End Function

	Public Shared Function ConvertLiteralText(ByVal text As String) As String

		' A missing literal becomes the keyword Nothing instead of failing on the EndsWith checks
		' below.
		If text Is Nothing Then
			text = "Nothing"
		ElseIf text.EndsWith("%") Then	'Short-Literal
			text = Functions.DeleteFromEnd(text, 1) & "S"
		ElseIf text.EndsWith("&") Then	'(Integer-Literal)
			text = Functions.DeleteFromEnd(text, 1) & "%"
		ElseIf Regex.IsMatch(text, "^&H[89ABCDEF][0-9A-F]{3}$", RegexOptions.IgnoreCase) Then
			text &= "S"
		End If

		Return text

	End Function

	''' <summary>
	''' Returns either an empty string or the owning project item's name followed by a dot, for the
	''' caller to put in front of the symbol name.
	''' </summary>
	Private Function ProjectItemPrefixToSolveTypeAmbiguity(ByVal symbol As VBSymbol) As String

		'enum and variables with same name (can happen in control class modules)

		Dim itemSymb As VBSymbol = symbol.GetProjectItemSymbol()

		'if the symbol belongs to a different project item and we have a private symbol with the same name,
		'we need to use a prefix to use the one of the other project item (must not be me!)
		If itemSymb IsNot ProjectItem.Symbol AndAlso ProjectItem.PrivateTypes.ContainsKey(symbol.NetName) Then
			Return itemSymb.NetName & "."
		End If

		Return ""	'nothing
	End Function

	Private Function ConvertMethodArguments(ByVal mainArg As VBArgument, ByVal methodSymb As VBSymbol, Optional ByVal methodArg As VBArgument = Nothing) As String
		If TranslateHelpers.UseCSharp Then Return ConvertMethodArgumentsCS(mainArg, methodSymb, methodArg)

		' Parameter types are resolved up front, because the IsScalar, RendersAsByVal and
		' ConvertAssignmentValue checks below all read them.
		For Each paramSymb As VBSymbol In methodSymb.Parameters
			paramSymb.EvalTypeSymbol(ProjectItem)
		Next

		Dim argText As String = ""
		Dim totalCount As Integer = methodSymb.ParametersCount
		Dim ignoreDefaultMember() As String = {}
		' Reads an optional comma-separated list of argument indexes, matched against CStr(index),
		' for which an added default-member call must be removed again.
		Dim vb6Attr As VB6TranslateAttribute = TryCast(methodSymb.Value, VB6TranslateAttribute)
		If vb6Attr IsNot Nothing Then
			ignoreDefaultMember = vb6Attr.SuppressDefaultMemberConversion.Split(","c)
		End If

		For index As Integer = 0 To mainArg.Operands.Count - 1

			Dim argItem As VBArgument = mainArg.Operands(index)
			Dim paramSymb As VBSymbol = Nothing
			Dim paramName As String = ""
			Dim [paramArray] As Boolean = False	'bug 4750

			' A named argument carries the parameter name in its first operand and the value in
			' its second. The value replaces argItem, so all later steps work on the value alone.
			If argItem.Symbol Is VBSymbol.NamedArgument Then
				paramSymb = argItem.Operands(0).Symbol
				paramName = paramSymb.NetName
				argItem = argItem.Operands(1)
			Else
				If totalCount > 0 Then
					' Positional arguments past the declared count, or at the last position when
					' that parameter is a ParamArray, get no parameter symbol. They are flagged as
					' ParamArray only for late-bound methods.
					If index >= totalCount OrElse (index = totalCount - 1 AndAlso methodSymb.Parameters(index).TestModifiers(SymbolModifiers.ParamArray)) Then
						If methodSymb.ParametersCount = 0 OrElse methodSymb.IsLateBoundMethod() Then
							[paramArray] = True
						End If
						'else: we have too many required args, ignore
					Else
						paramSymb = methodSymb.Parameters(index)
					End If
				End If
			End If
			' The argument is converted with its own kind first. The steps below only wrap, unwrap
			' or adjust this text.
			Dim argText2 As String = ConvertArgument(argItem, argItem.Kind, Nothing, Nothing)

			'workaround: in VB6, an object parameter can actually be passed as simple value. We found this in OLE2.DLL but I think it's in other typelibs too
			'we solve this by just adding GetDefaultMember(), unless we have an array or one of the listed indexes
			If TranslateHelpers.GetDefaultMemberArgument(argText2) IsNot Nothing Then
				' The default-member call is removed when the attribute lists this index or when
				' the target parameter is not scalar. In that case the object itself is what gets
				' passed.
				If Array.IndexOf(ignoreDefaultMember, CStr(index)) >= 0 OrElse (paramSymb IsNot Nothing AndAlso Not paramSymb.IsScalar(True)) Then
					argText2 = TranslateHelpers.UnwrapGetDefaultMember(argText2)
				End If
			End If

			'convert base if necessary
			If mainArg.Symbol.IsArray() Then
				Dim pragma As VBPragma = mainArg.Symbol.SearchPragma("shiftindexes")
				If pragma IsNot Nothing Then
					If pragma.Arguments.Length > index + 1 AndAlso Not IsAnyOf(pragma.Arguments(index + 1), "", "0") Then
						Dim baseValue As String = pragma.Arguments(index + 1)
						If IsNumeric(argText2) AndAlso IsNumeric(baseValue) Then
							argText2 = (CInt(argText2) - CInt(baseValue)).ToString()
						ElseIf IsNumeric(argText2) OrElse Regex.IsMatch(argText2, pragma.Arguments(0), RegexOptions.IgnoreCase) Then
							argText2 &= " - " & baseValue
						End If
					End If
				End If
			End If

			' Only real parameters get assignment conversion. ParamArray overflow and unmatched
			' arguments keep their converted text.
			If paramSymb IsNot Nothing AndAlso paramSymb.Kind = SymbolKind.Parameter Then
				'also handles ParamArray-Parameter
				argText2 = ConvertAssignmentValue(argText2, argItem.Kind, argItem, paramSymb)
			End If

			'special handling in this condition: missing values can happen in lateboundmethods with byvalparams. Then: missing is not passed by the compiler
			'Missing7 should never happen either, in argTextN...
			If argItem.Symbol Is VBSymbol.MissingValueSymbol AndAlso (Not [paramArray] OrElse methodSymb.IsLateBoundMethod()) Then
				argText2 = ""
			End If

			Dim passByReference As Boolean = False
			' These three special values are not writable locations, yet they still go on to the
			' by-reference check so they can be wrapped in ByVal6 below.
			Dim isNullValue As Boolean = IsAnyOf(argText2, "Null6", "Empty6", "Missing6")
			' Order matters here: an expression that cannot be passed by reference is never
			' treated as by reference. After that, a known parameter decides, and for late-bound
			' calls the method argument's symbol is asked by method name and index.
			If Not CanBePassedByReference(argText2) AndAlso Not isNullValue Then
				passByReference = False
			ElseIf paramSymb IsNot Nothing Then
				passByReference = Not paramSymb.RendersAsByVal(False, False)
			ElseIf paramSymb Is Nothing AndAlso methodSymb.IsLateBoundMethod() AndAlso methodArg IsNot Nothing AndAlso methodArg.Symbol IsNot Nothing Then
				passByReference = methodArg.Symbol.IsLateBoundByrefParameter(methodSymb.Name, index, Nothing)
			End If

			If passByReference Then

				'decide if we wrap a literal or null7 value into a ByVal6...

				'evaluate symbol of current argument
				Dim argSymb As VBSymbol = argItem.GetRightmostOperand(Nothing).Symbol
				Dim wrapByVal As Boolean = False
				' For a member access, argSymb is the rightmost member and operSymb is the object
				' it is read from.
				If argItem.Symbol.Name = "." Then
					'the symbol is a member of the left-operand symbol...
					Dim operSymb As VBSymbol = argItem.Operands(0).Symbol
					' Members of user-defined types are left alone. Class variables and writable
					' properties outside modules are wrapped, so the call receives a copy and not
					' the member itself.
					If argSymb.ParentSymbol Is Nothing OrElse argSymb.ParentSymbol.Kind <> SymbolKind.Type Then	'no type members
						If argSymb.Kind = SymbolKind.ClassVar OrElse (argSymb.Kind = SymbolKind.Property AndAlso Not argSymb.TestModifiers(SymbolModifiers.ReadOnly)) Then
							If argSymb.ParentSymbol Is Nothing OrElse argSymb.ParentSymbol.Kind <> SymbolKind.Module Then	'no defintions in module-symbols
								wrapByVal = True	'the symbol is not a variable defined in a module...
							End If
						ElseIf operSymb.IsObject() OrElse operSymb.IsVB6Variant() Then
							'Bug 8686: check for lateboundproperties pragma to solve member ambiguity
							Dim pragma As VBPragma = operSymb.SearchPragma("lateboundproperties")
							If pragma IsNot Nothing Then
								Dim memberSymb As VBSymbol = argItem.Operands(1).Symbol
								If ParseHelpers.IsWordMatch(memberSymb.Name, pragma.Arguments(0)) AndAlso ParseHelpers.IsWordMatch(operSymb.Name, pragma.Arguments(1)) Then
									wrapByVal = True
								End If
							End If
						End If
					End If
				ElseIf isNullValue Then
					wrapByVal = True
				End If
				If wrapByVal Then
					argText2 = WrapArgumentText("ByVal6", argText2)
				End If
			End If

			'assign named argument, if used
			If paramName.Length > 0 Then argText2 = OutputCode.FormatCode("§0:=§1", paramName, argText2)

			'append comma if necessary
			If index > 0 AndAlso Not argText.EndsWith("(") AndAlso Not argText2.StartsWith(")") Then argText &= ", "
			argText &= argText2
		Next

		'embed in parenthesis if necessary
		If argText.Length > 0 OrElse methodSymb.ParentSymbol IsNot Nothing Then
			argText = Functions.EmbedInParenthesis(argText)
		End If

		Return argText

	End Function

	Public Function ConvertAssignmentValue(ByVal argText As String, ByVal argKind As ArgumentKind, ByVal fromArg As VBArgument, ByVal toSymb As VBSymbol, Optional ByVal toArg As VBArgument = Nothing) As String

		'converts an assignment value...

		Dim symb As VBSymbol = ProjectItem.PeekSymbol()

		'get type names of symbols...
		Dim fromOperand As VBArgument = fromArg.GetRightmostOperand(Nothing)
		Dim fromSymb As VBSymbol = fromOperand.Symbol
		' If either side's type cannot be resolved, no conversion is attempted and the text comes
		' back unchanged.
		If fromSymb.EvalTypeSymbol(ProjectItem) Is Nothing OrElse toSymb.EvalTypeSymbol(ProjectItem) Is Nothing Then
			Return argText
		End If

		If argText.StartsWith("New ") Then
			' Object creation needs no type conversion. Only when it goes into a variant, and the
			' created type does not support variant conversion, is it wrapped in CVar6.
			If toSymb.IsVB6Variant AndAlso fromArg.Operands.Count = 1 AndAlso Not fromArg.Operands(0).Symbol.SupportsVariantConversion(False) Then
				argText = WrapArgumentText("CVar6", argText)
			End If
			Return argText
		End If

		Dim fromType As String = fromSymb.TypeSymbol.NetName
		Dim toType As String = toSymb.TypeSymbol.NetName

		' fromType and toType are reduced to comparison keys (VB6Variant, OLE_COLOR, StdPicture,
		' Icon, Cursor and a "()" array suffix), so the equality test below can decide whether any
		' conversion is needed.
		If fromSymb.IsVB6Variant OrElse fromOperand.IsVB6Variant OrElse argText.StartsWith("CVar6(") Then
			fromType = "VB6Variant"
		End If
		If toSymb.IsVB6Variant Then
			toType = "VB6Variant"
		End If

		If TranslateHelpers.IsColorType(fromSymb.NetType) OrElse TranslateHelpers.IsColorType(fromType) Then
			fromType = "OLE_COLOR"
		End If
		If TranslateHelpers.IsColorType(toSymb.NetType) OrElse TranslateHelpers.IsColorType(toType) Then
			toType = "OLE_COLOR"
		End If

		'check for image to stdPicture conversion
		If fromType = "Image" AndAlso toType = "Image" AndAlso Functions.IsPictureTypeName(fromSymb.TypeSymbol.FullName) <> Functions.IsPictureTypeName(toSymb.TypeSymbol.FullName) Then
			If Functions.IsPictureTypeName(fromSymb.TypeSymbol.FullName) Then
				fromType = "StdPicture"
			Else
				toType = "StdPicture"
			End If
			'check for StdDataFormat
		ElseIf IsAnyOf(fromType, "StdDataFormat", "StdFormat.StdDataFormat") AndAlso toSymb.Name = "DataFormat" AndAlso toArg IsNot Nothing AndAlso toArg.Symbol.Name = "." AndAlso toArg.Operands(0).Symbol.NetType IsNot Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then
			Stop
		End If

		If toSymb.NetType Is GetType(System.Drawing.Icon) Then toType = "Icon"
		If fromSymb.NetType Is GetType(System.Drawing.Icon) OrElse argText.StartsWith("My.Resources.ico") Then fromType = "Icon"
		If argText.StartsWith("My.Resources.cur") Then fromType = "Cursor"

		'adjust empty array expressions
		If fromSymb.IsArray() AndAlso fromArg.GetRightmostOperand(Nothing).Operands.Count = 0 Then fromType &= "()"
		If toSymb.IsArray() AndAlso (toArg Is Nothing OrElse toArg.GetRightmostOperand(Nothing).Operands.Count = 0) Then toType &= "()"

		'Bug 7913: Don't convert StrConv to array if assigned to a String
		If toType = "Byte()" AndAlso fromSymb.Name = "StrConv" AndAlso argText.StartsWith("StrConv6") Then
			fromType = "String"
		End If


		'no conversion necessary?
		If fromType = toType Then Return argText

		'no conversion necessary if toType = Object
		If argKind = ArgumentKind.Object AndAlso IsAnyOf(toType, "Object") Then Return argText


		' The branches below are tried in order and at most one applies, so the first match wins.
		' Byte arrays and strings, and dates and numbers, are checked before everything else.
		If fromType = "Byte()" AndAlso IsAnyOf(toType, "String", "String*") Then
			'bug 8487: conversion for byte array needed
			argText = WrapArgumentText("ByteArrayToString6", argText, toSymb)
			'check for string conversion
		ElseIf IsAnyOf(fromType, "String", "String*") AndAlso toType = "Byte()" Then
			'bug 7654: conversion for byte array needed
			argText = WrapArgumentText("StringToByteArray6", argText, toSymb)
		ElseIf fromType = "Date" AndAlso ParseHelpers.IsNumericTypeName(toType) Then
			argText = Me.GenerateDateToDouble(argText)
		ElseIf toType = "Date" AndAlso ParseHelpers.IsNumericTypeName(fromType) Then
			argText = Me.GenerateDoubleToDate(argText)
		Else
			' Here toSymb is a comparison operator. A number compared with a Date operand on the
			' right is turned into a date first.
			If ParseHelpers.IsNumericTypeName(fromType) AndAlso IsAnyOf(toSymb.Name, "=", "<>", "<", "<=", ">", ">=") AndAlso toArg IsNot Nothing AndAlso toArg.GetRightmostOperand(Nothing).Symbol.TypeName = "Date" Then
				argText = Me.GenerateDoubleToDate(argText)
			ElseIf fromType = "Boolean" Then
				'check for conversion from boolean
				If toType = "Byte" Then
					argText = WrapArgumentText("CByte", argText, toSymb)
					'Bug 7694: CBool/CShort cast needed
				ElseIf ParseHelpers.IsNumericTypeName(toType) Then
					argText = WrapArgumentText("CShort", argText, toSymb)
				End If
			ElseIf toSymb.IsVB6Variant AndAlso Not fromSymb.IsScalar(True) AndAlso Not fromSymb.IsVB6Variant AndAlso Not fromSymb.TypeSymbol.SupportsVariantConversion(False) Then
				'bug 8488
				If toArg IsNot Nothing AndAlso toArg.IsArray(Nothing) Then
					argText = WrapArgumentText("CVarArray6", argText, toSymb)
				Else
					argText = WrapArgumentText("CVar6", argText, toSymb)
					' A user-defined type reaching this point only gets a warning, added to the
					' code generator's output.
					If fromSymb.TypeSymbol.Kind = SymbolKind.Type Then
						CodeGenerator.AppendWarning(VB6WarningID.ArrayPossibleDimensionMixup)	'probably something wrong with array indexes...
					End If
				End If
			ElseIf toSymb.IsVB6Variant AndAlso toSymb.IsArray AndAlso argText.StartsWith("Array6(") AndAlso fromSymb.Name = "Array" Then
				argText = WrapArgumentText("CVarArray6", argText)
			ElseIf toSymb.IsVB6Variant AndAlso argText = "Nothing" Then
				argText = "VB6Variant.Nothing"
			ElseIf (fromSymb.IsVB6Variant OrElse fromType = "VB6Variant") AndAlso toType = "Boolean" AndAlso symb.GetBooleanPragma("nullsupport", False) AndAlso Not ParseHelpers.IsBooleanOperator(toSymb.Name) Then
				argText = WrapArgumentText("CBool6", argText, toSymb)
			ElseIf fromSymb.IsVB6Variant AndAlso toSymb.IsEnumValue() Then
				argText = WrapArgumentText("CInt", argText, toSymb)
			ElseIf toSymb.IsEnumValue() AndAlso Regex.IsMatch(argText, "^(IIf|Choose)6?\(", RegexOptions.IgnoreCase) Then
				'bug 8577
				argText = WrapArgumentText("CInt", argText, toSymb)
			ElseIf fromSymb.IsVB6Variant AndAlso Not toSymb.IsVB6Variant AndAlso toSymb.Kind = SymbolKind.Parameter AndAlso toSymb.IsArray() Then
				'bug 8559
				TranslateHelpers.AppendValueSuffix(argText)
			Else
				' A non-array variant going into a non-variant that cannot take variants gets the
				' value suffix. The one exception is an Object parameter of a method whose name
				' ends in "6" and exists on VB6VariantMethods, which is found by reflection.
				If fromSymb.IsVB6Variant AndAlso Not fromArg.IsArray(Nothing) AndAlso Not toSymb.IsVB6Variant AndAlso (toArg Is Nothing OrElse Not toArg.IsArray(Nothing)) AndAlso Not toSymb.TypeSymbol.SupportsVariantConversion(False) Then
					Dim passByRef As Boolean = True
					If toSymb.Kind = SymbolKind.Parameter AndAlso IsAnyOf(toSymb.TypeName, "Object") AndAlso toSymb.ParentSymbol IsNot Nothing AndAlso toSymb.ParentSymbol.NetName.EndsWith("6") AndAlso GetType(VB6VariantMethods).GetMethod(toSymb.ParentSymbol.NetName) IsNot Nothing Then
						'for known VB6 functions we can pass by ref. Otherwise a suffix was added.
						passByRef = False
					End If
					If passByRef Then TranslateHelpers.AppendValueSuffix(argText)	'bug 8850
				ElseIf fromArg.IsLateBoundVariantMember(symb, False) AndAlso Not toSymb.IsVB6Variant AndAlso toArg IsNot Nothing AndAlso toArg.IsArray(Nothing) AndAlso toSymb.TypeSymbol.SupportsVariantConversion(False) Then
					argText = WrapArgumentText("CVar6", argText, toSymb)
				ElseIf fromArg.IsLateBoundVariantMember(symb, False) AndAlso Not toSymb.IsVB6Variant AndAlso Not toSymb.IsScalar(True) AndAlso toSymb.TypeSymbol.SupportsVariantConversion(False) Then
					'Bug 8850: Must also do CVar with arrays
					argText = WrapArgumentText("CVar6", argText, toSymb)
				ElseIf fromArg.IsLateBoundVariantMember(symb, False) AndAlso toSymb.IsScalar(True) Then
					If toSymb.IsEnumValue() OrElse IsAnyOf(toSymb.TypeName, "Integer", "Long") Then
						argText = WrapArgumentText("CInt", argText, toSymb)
					Else
						argText = WrapArgumentText("CVar6", argText, toSymb)
					End If
				ElseIf toSymb.IsEnumValue() AndAlso fromArg.IsVB6Variant AndAlso Not argText.StartsWith("CInt(") Then
					argText = WrapArgumentText("CInt", argText)
				ElseIf IsAnyOf(fromType, "Icon", "Cursor") AndAlso Functions.IsPictureTypeName(toType) Then
					argText &= ".ToBitmap()"
				ElseIf Functions.IsPictureTypeName(fromType) AndAlso toType = "Icon" Then
					argText = WrapArgumentText("BitmapToIcon6", argText)
				ElseIf toType = "Icon" AndAlso Functions.StartsEndsWith(argText, "LoadPicture6(", ")") Then
					'bug 8824
					Dim tokens() As String = ParseHelpers.GetTokens(argText, True)
					' Only a LoadPicture6 call with no comma, meaning a single argument, is
					' rewritten into an Icon constructor by replacing its first token, e.g.
					' LoadPicture6(f) becomes New System.Drawing.Icon(f).
					If ParseHelpers.FindToken(tokens, 0, ",") < 0 Then
						tokens(0) = "New System.Drawing.Icon"
						argText = String.Join("", tokens)
					End If
				Else
					' An icon assigned to an Integer, Long or Double passes its Handle.
					If fromType = "Icon" AndAlso IsAnyOf(toType, "Integer", "Long", "Double") Then
						argText &= ".Handle"
					ElseIf toType.Contains("FormWindowState") AndAlso IsAnyOf(argText, "VBA.VbFileAttribute.vbNormal", "FileAttribute.Normal") Then
						argText = "VBRUN.FormWindowStateConstants.vbNormal"
					ElseIf toType = "OLE_COLOR" AndAlso fromType <> "OLE_COLOR" Then
						argText = WrapArgumentText("FromOleColor6", argText, toSymb)
					ElseIf toType <> "OLE_COLOR" AndAlso fromType = "OLE_COLOR" Then
						argText = WrapArgumentText("ToOleColor6", argText, toSymb)
					ElseIf argKind = ArgumentKind.Scalar AndAlso fromType = "Object" AndAlso TranslateHelpers.GetDefaultMemberArgument(argText) Is Nothing Then
						'assignment from an object to a value type
						If symb.RequiresDefaultMemberSupport(False) Then
							argText = TranslateHelpers.WrapGetDefaultMember(argText)
						Else
							'init var with nothing...
							If fromSymb IsNot Nothing AndAlso fromSymb.CannotContainObjectReferences() Then
								Return argText	'no need to whine - the value can also be uninitialized...
							End If
							CheckMissingGetDefaultMember(symb, argText)
						End If
					ElseIf Functions.IsPictureTypeName(toType) Then
						' A picture target reads the source type's default member when that
						' member's type has the target's NetName.
						Dim defSymb As VBSymbol = fromSymb.TypeSymbol.GetDefaultSymbol(Nothing, False)
						If (defSymb IsNot Nothing) AndAlso (defSymb.EvalTypeSymbol(ProjectItem) IsNot Nothing) AndAlso defSymb.TypeSymbol.NetName = toSymb.TypeSymbol.NetName Then
							argText &= "." & defSymb.NetName
						End If
					Else
						'String(1, "A")...
						Dim defSymb As VBSymbol = fromSymb.TypeSymbol.GetDefaultSymbol(Nothing, False)
						If (defSymb IsNot Nothing) AndAlso (defSymb.EvalTypeSymbol(ProjectItem) IsNot Nothing) AndAlso ParseHelpers.IsScalarVB6Type(defSymb.TypeSymbol.Name) AndAlso ParseHelpers.IsScalarVB6Type(toType) Then
							argText &= "." & defSymb.NetName
						End If
					End If
				End If
			End If
		End If

		Return argText

	End Function

	Protected Function ConvertDataRecordsetMember(ByVal text As String, ByVal argSymb As VBSymbol) As String

		' The rewrite runs only when the assumed type of the argument symbol is a data control.
		Dim declSymb As VBSymbol = argSymb.EvalAssumedTypeSymbol(ProjectItem)
		If (declSymb IsNot Nothing) AndAlso declSymb.IsDataControl() Then
			'bug 7473 - datacontrol
			Const findDataMembers As String = "(?<ctrl>[^\.]*)\.(?<rec>Recordset|Resultset)\.(?<method>Move|MoveFirst|MovePrevious|MoveNext|MoveLast|AddNew|Update|CancelUpdate|FindFirst|FindPrevious|FindNext|FindLast|NextRecordset|Requery|Seek|BatchUpdate|CancelBatch|MoreResults|Resync|Bookmark|AbsolutePosition|PercentPosition|Filter|Sort)\b"
			' Each matching Recordset or Resultset member is flattened into one underscore name on
			' the control, e.g. "Data1.Recordset.MoveNext" becomes "Data1.Recordset_MoveNext".
			' Case is ignored, and \b stops partial member names from matching.
			text = Regex.Replace(text, findDataMembers, "${ctrl}.${rec}_${method}", RegexOptions.IgnoreCase)
		End If
		Return text

	End Function

	Protected Function GenerateDoubleToDate(ByVal argText As String, Optional ByVal toSymb As VBSymbol = Nothing) As String
		If TranslateHelpers.UseCSharp Then Return GenerateDoubleToDateCS(argText, toSymb)

		' A literal 0 maps straight to EmptyDate6. This keeps it the inverse of
		' GenerateDateToDouble, which maps EmptyDate6 back to "0".
		If argText = "0" Then
			Return "EmptyDate6"
		Else
			Return WrapArgumentText("DoubleToDate6", argText, toSymb)
		End If
	End Function

	Protected Function GenerateDateToDouble(ByVal argText As String, Optional ByVal toSymb As VBSymbol = Nothing) As String
		If TranslateHelpers.UseCSharp Then Return GenerateDateToDoubleCS(argText, toSymb)

		If argText = "EmptyDate6" Then
			Return "0"
		Else
			Dim tokens() As String = ParseHelpers.GetTokens(argText, False)
			' Expressions containing an arithmetic operator token are parenthesized first, so the
			' whole expression stays grouped as one operand inside DateToDouble6.
			If ParseHelpers.FindToken(tokens, 0, "+", "-", "*", "/", "\") >= 0 Then
				argText = Functions.EmbedInParenthesis(argText)
			End If
			Return WrapArgumentText("DateToDouble6", argText, toSymb)
		End If
	End Function

	Private Function WrapArgumentText(ByVal wrappingMethod As String, ByVal argText As String, Optional ByVal toSymb As VBSymbol = Nothing, Optional ByVal refOutPrefix As String = "") As String

		' The warning fires when the target is a by-reference parameter of a method other than the
		' current one and the argument is a writable location. Once wrapped, the call result can
		' no longer be written back.
		If toSymb IsNot Nothing AndAlso toSymb.Kind = SymbolKind.Parameter AndAlso Not toSymb.RendersAsByVal(False, False) AndAlso CanBePassedByReference(argText) AndAlso ProjectItem.PeekSymbol() IsNot toSymb.ParentSymbol Then
			CodeGenerator.AppendWarning(VB6WarningID.ExternalWrapperMethodDoesntCast, wrappingMethod, argText)
		End If

		'wrapping ByVal6 is already included into ByVal6
		Dim m As Match = Regex.Match(argText, "^(VB6Helpers\.ByVal|ByVal6)\((?<value>[^)]+)\)$")
		If m.Success Then argText = m.Groups("value").Value

		' Method templates that contain "§" placeholders are formatted before use.
		If wrappingMethod.Contains("§") Then wrappingMethod = OutputCode.FormatCode(wrappingMethod)

		' refOutPrefix is placed directly before the argument inside the parentheses, and is empty
		' by default.
		Return OutputCode.FormatCode("§0(§1§2)", wrappingMethod, refOutPrefix, argText)

	End Function

	Private Sub WrapEnumIfWithVariant(ByRef argText1 As String, ByRef argText2 As String, ByVal arg1 As VBArgument, ByVal arg2 As VBArgument)
		If TranslateHelpers.UseCSharp Then WrapEnumIfWithVariantCS(argText1, argText2, arg1, arg2) : Return

		Dim symbol1 As VBSymbol = arg1.GetRightmostOperand(Nothing).Symbol
		Dim symbol2 As VBSymbol = arg2.GetRightmostOperand(Nothing).Symbol
		Dim symb As VBSymbol = ProjectItem.PeekSymbol()

		'convert enum to CInt
		If symbol1.IsEnumValue AndAlso Not argText1.StartsWith("CInt(") Then
			If argText2.Contains("CVar6(") OrElse arg2.IsVB6Variant() OrElse arg2.IsLateBoundVariantMember(symb, False) Then
				argText1 = WrapArgumentText("CInt", argText1)
			End If
		ElseIf symbol2.IsEnumValue AndAlso Not argText2.StartsWith("CInt(") Then
			If argText1.Contains("CVar6(") OrElse arg1.IsVB6Variant() OrElse arg1.IsLateBoundVariantMember(symb, False) Then
				argText2 = WrapArgumentText("CInt", argText2)
			End If
		End If

	End Sub

	Friend Function CanBePassedByReference(ByVal argText As String) As Boolean
		If TranslateHelpers.UseCSharp Then Return CanBePassedByReferenceCS(argText, Nothing)

		'check if some expression is passed by reference
		If Regex.IsMatch(argText, "^(Me|New .*|\(.*\))$", RegexOptions.IgnoreCase) Then Return False
		' A text starting with any of these conversion or helper calls is a call result, not a
		' variable. ByVal6 is in the list, so an argument that is already wrapped is never wrapped
		' again.
		If Regex.IsMatch(argText, "^(ByVal6|CByte|CBool6?|CShort|CInt|CSng|CDbl6?|CDate6?|CStr|CVar6|CVarArray6|Int|Abs6|Math\..+|VB\..+|Left6?|Right6?|Mid6?|Val?6|IIf6?|Int6?|Fix|ToOleColor6|FromOleColor6|DateToDouble6|DoubleToDate6|BitmapToIcon6|ByteArrayToString6|StringToByteArray6)\(", RegexOptions.IgnoreCase) Then Return False
		' Empty text (such as a dropped missing argument), boolean literals and special constants
		' cannot be passed by reference.
		If IsAnyOf(argText, "", "False", "True") OrElse TranslateHelpers.IsSpecialConstant(argText) Then Return False
		Dim tokens() As String = ParseHelpers.GetTokens(argText, False)
		' Any arithmetic or concatenation operator token makes the text a computed value.
		' Everything else, such as a plain name, member access or indexed element, counts as
		' passable by reference.
		If ParseHelpers.FindToken(tokens, 0, "+", "-", "*", "/", "\", "&") >= 0 Then Return False
		Return True
	End Function


End Class
