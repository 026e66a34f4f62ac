' Turns parsed VB6 expressions, array bounds and GoSub jumps into C# source text.
' ConvertExpressionCS is the hub. It asks Converter for the C# text and its C# type name. When an
' assignment target is given, it compares that type with the target's VB6 type and wraps the text
' in a cast, a GenerateConversionCS call or a helper call. ConvertBooleanExpressionCS and
' ConvertIndicesCS build on it for conditions and array dimensions. ConvertGosubCS shares the
' class counters ReturnLabelCount and SkipLabelCount, so each generated label number is new. The
' §-placeholders in templates are filled in by OutputCode.FormatCode.
Imports System.Text
Imports System.Text.RegularExpressions

Imports DorteTia.VBLibrary
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

#Region "Private constants"

    ''' <summary>
    ''' Used only by ConvertGosubCS when no return push is needed; with LabelPrefix and
    ''' SkipLabelCount, a count of 3 yields LabelPrefix &amp; "SkipLabel_3".
    ''' </summary>
    Protected Const skipLabelName As String = "SkipLabel_"

#End Region

#Region "Private variables"

#End Region

#Region "Protected variables"

#End Region

#Region "Generate expressions"

    ''' <summary>
    ''' Builds C# text converting argText to the C# type named by targetType. Under the UseCast
    ''' option it emits .ToString() or a C-style cast; otherwise it calls the matching VB conversion
    ''' helper. A target missing from the Select returns argText unchanged, e.g. "int" on "x"
    ''' without UseCast gives a CInt helper call.
    ''' </summary>
    Public Function GenerateConversionCS(targetType As String, argText As String, Optional argSymb As VBSymbol = Nothing) As String
        Dim activeSymbol As VBSymbol = ProjectItem.PeekSymbol()

        If argSymb Is Nothing Then
            ' When argText is not a resolvable name, argSymb stays Nothing and the UseCast option
            ' of the current symbol applies instead of the argument's.
            argSymb = ProjectItem.FindSymbol(argText, activeSymbol, False, Nothing, "")
        End If

        If argSymb IsNot Nothing Then
            activeSymbol = argSymb
        End If

        Dim useCast As Boolean

        If activeSymbol IsNot Nothing Then
            useCast = activeSymbol.GetCSharpOption("UseCast")
        End If

        If useCast Then
            ' With UseCast, a string target gets .ToString() only for the listed VB6 scalar types;
            ' anything else falls through to the CStr helper below, wrapped in parentheses when
            ' needed so .ToString() binds to the whole expression.
            If targetType = "string" Then
                If argSymb IsNot Nothing Then
                    If IsAnyOf(argSymb.TypeName, "Boolean", "Byte", "Integer", "Long", "Currency", "Single", "Double", "Date") Then
                        Return OutputCode.FormatCode("§0.ToString()", TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(argText, False))
                    End If
                End If
            Else
                ' A string argument is not cast, since C# rejects an explicit cast from string to
                ' a numeric type; such arguments go to the helper function instead.
                If argSymb Is Nothing OrElse (argSymb.TypeName <> "String" AndAlso argSymb.NetType IsNot GetType(String)) Then
                    Return OutputCode.FormatCode("(§0)§1", targetType, TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(argText, False))
                End If
            End If
        End If

        Dim castFunction As String = ""

        Select Case targetType
            Case "bool"
                castFunction = "CBool"
            Case "byte"
                castFunction = "CByte"
            Case "short"
                castFunction = "CShort"
            Case "int"
                castFunction = "CInt"
            Case "long"
                castFunction = "CLng"
            Case "float"
                castFunction = "CSng"
            Case "double"
                castFunction = "CDbl"
            Case "decimal"
                castFunction = "CDec"
            Case "string"
                castFunction = "CStr"
            Case "DateTime"
                castFunction = "CDate"
        End Select

        ' The argument sits inside the helper call's own parentheses, so outer parentheses on it
        ' are dropped.
        If castFunction.Length > 0 Then
            Return OutputCode.FormatCode("§h.§0(§1)", castFunction, TranslateHelpersCS.DropParenthesisCS(argText))

        Else
            Return argText
        End If

    End Function

    ''' <summary>
    ''' Emits class-level declarations for locals that must survive between calls. If the method
    ''' itself is Static, every inner symbol is emitted; otherwise only those marked Static. Each
    ''' declaration ends with ";" on its own line, and a blank line follows when anything was
    ''' emitted. An empty string means nothing was emitted.
    ''' </summary>
    Private Function GenerateStaticVariablesCS(methodSymb As VBSymbol) As String

        Dim block As New StringBuilder
        Dim declarations As String
        Dim methodName As String

        Dim isStatic As Boolean = methodSymb.TestModifiers(SymbolModifiers.Static)

        methodName = methodSymb.Name

        Select Case methodSymb.Kind
            Case SymbolKind.PropertyGet
                methodName &= "Get"
            Case SymbolKind.PropertyLet
                methodName &= "Let"
            Case SymbolKind.PropertySet
                methodName &= "Set"
        End Select

        ' Prefix handed to ConvertSymbolCS, so each declaration starts with "private" and the
        ' keyword from GetStaticKeywordCS.
        declarations = "private " & GetStaticKeywordCS()

        For Each innerSymbol As VBSymbol In methodSymb.Symbols

            If Not innerSymbol.TestModifiers(SymbolModifiers.Static) AndAlso Not isStatic Then
                Continue For
            End If

            block.AppendLine(ConvertSymbolCS(innerSymbol, declarations, False) & ";")
        Next

        If block.Length > 0 Then
            block.AppendLine()
        End If

        Return block.ToString()
    End Function

    ''' <summary>
    ''' Converts arg to C# and reports the C# type of the produced text through resultTypeName.
    ''' Without assignedArg, the text is returned as converted. With it, the text is wrapped so it
    ''' fits the VB6 type of the assigned symbol, and resultTypeName is updated to the target's C#
    ''' type whenever the text changed.
    ''' </summary>
    Private Function ConvertExpressionCS(arg As VBArgument,
                                         Optional argKind As ArgumentKind = ArgumentKind.Scalar,
                                         Optional assignedArg As VBArgument = Nothing,
                                         Optional ByRef resultTypeName As String = "") As String

        If assignedArg IsNot Nothing Then
            ' Runs before conversion so the argument is shaped for the symbol it is assigned to.
            Converter.AdjustExpressionForAssignment(arg, assignedArg.Symbol)
        End If

        Dim result As String = Converter.ConvertArgumentCS(arg, argKind, Nothing, Nothing, resultTypeName)

        Dim isEnum As Boolean = False

        If Not String.IsNullOrEmpty(resultTypeName) Then

            isEnum = Converter.IsEnumTypeNameCS(resultTypeName)

            ' Array results get a rank marker on the type name: rank 1 gives "()" and rank 2 gives
            ' "(,)". This is why "byte()" is tested further down.
            Dim subArg2 As VBArgument = arg.GetRightmostOperand(Nothing)

            If subArg2.IsArray(Nothing) Then
                resultTypeName &= OutputCode.FormatCode("(§0)", New String(","c, Math.Max(subArg2.Symbol.ArrayRank() - 1, 0)))
            End If
        End If

        ' C# does not allow base as a standalone value, so the object itself is referred to as
        ' this.
        If result = "base" Then
            result = "this"
        End If

        If assignedArg Is Nothing Then
            Return result
        End If

        Dim assignedSymb As VBSymbol = assignedArg.Symbol
        ' WARNING: The assigned symbol may not have a value at this time.

        Dim targetTypeName As String = assignedSymb.EvalInferredTypeName(ProjectItem, assignedSymb.TypeName)

        Dim currentSymbol As VBSymbol = ProjectItem.PeekSymbol()
        Dim pragma As VBPragma

        If currentSymbol IsNot Nothing Then
            pragma = currentSymbol.SearchPragma("changetype", targetTypeName)
            If pragma IsNot Nothing Then
                targetTypeName = pragma.Arguments(1)
            End If

        End If

        ' For array targets the qualifier uses C# brackets (rank 2 gives "[,]"). A trailing
        ' "(...)" such as "Byte()" is stripped before the element type is mapped to C#.
        If assignedArg.IsArray(Nothing) Then
            Dim arrayQualifier As String = OutputCode.FormatCode("[§0]", New String(","c, Math.Max(assignedSymb.ArrayRank() - 1, 0)))

            targetTypeName = Regex.Replace(targetTypeName, "\(.*?\)$", "")

            Dim targetType2 As String = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(targetTypeName, ProjectItem)

            ' StrConv output assigned to a Byte array is wrapped in StringToByteArray, and the
            ' reported type becomes byte[].
            If targetType2 = "byte" AndAlso arg.Symbol.Name = "StrConv" AndAlso result.StartsWith(TranslateHelpers.VB6HelpersClassName & ".StrConv(") Then
                resultTypeName = targetType2 & arrayQualifier
                Return OutputCode.FormatCode("§h.StringToByteArray(§0)", result)
            End If

            ' An object result assigned to an array is cast to the array type, e.g. "(T[,])
            ' result" for a two-dimensional target with C# element type T. Other array assignments
            ' pass through untouched.
            If IsAnyOf(resultTypeName, "object") Then
                resultTypeName = targetType2 & arrayQualifier
                Return OutputCode.FormatCode("(§0) §1", resultTypeName, result)
            End If

            Return result
        End If

        If targetTypeName = "dynamic" Then
            ' there will be no conversion. So the result remains unchanged.
            Return result
        End If

        ' Dynamic results are kept as they are unless Converter decides this particular text still
        ' needs converting.
        If resultTypeName = "dynamic" AndAlso Not Converter.DynamicMustBeConverted(result) Then
            Return result
        End If

        ' These pairs need no conversion, because VB6 Integer, Long and Date correspond to C#
        ' short, int and DateTime. Matching names and an Object target also pass through.
        If targetTypeName = "Integer" Then
            If resultTypeName = "short" Then
                Return result
            End If

        ElseIf targetTypeName = "Long" Then
            If resultTypeName = "int" Then
                Return result
            End If

        ElseIf targetTypeName = "Date" Then
            If resultTypeName = "DateTime" Then
                Return result
            End If

        ElseIf EqualStrings(resultTypeName, targetTypeName) OrElse targetTypeName = "Object" Then
            Return result
        End If

        ' Kept to detect at the end whether any branch rewrote the text; only then is
        ' resultTypeName changed.
        Dim resultBackup As String = result

        ' Do not do any conversion, if function was called on .NET object
        If Regex.IsMatch(result, "^" & TranslateHelpers.VB6HelpersClassName & ".(InvokeGetDefault|Invoke|GetDefaultMember)\(") Then
            If IsAnyOf(targetTypeName, "Boolean", "Byte", "Integer", "Long", "Single", "Double", "Currency", "String", "Date") Then
                Dim targetType2 As String = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(targetTypeName, ProjectItem)
                result = Regex.Replace(result, "^" & TranslateHelpers.VB6HelpersClassName & ".(InvokeGetDefault|Invoke|GetDefaultMember)", "$0<" & targetType2 & ">")
                resultTypeName = targetType2
                Return result
            End If
        End If

        ' Numbers become a comparison via CoerceNumericToBooleanCS, dates go through DateToDouble
        ' first, and any other non-bool type uses the CBool helper.
        If targetTypeName = "Boolean" Then
            If IsAnyOf(resultTypeName, "byte", "short", "int", "float", "double", "decimal") Then
                result = TranslateHelpersCS.CoerceNumericToBooleanCS(result, False)
            ElseIf resultTypeName = "DateTime" Then
                result = TranslateHelpersCS.CoerceNumericToBooleanCS(OutputCode.FormatCode("§h.DateToDouble(§0)", result), False)
            ElseIf resultTypeName <> "bool" Then
                result = OutputCode.FormatCode("§h.CBool(§0)", result)
            End If

        ElseIf targetTypeName = "String" Then
            If isEnum Then
                ' this prevents to print the name of the enumeration constant rather than a number
                result = OutputCode.FormatCode("§0.ToString(""D"")", TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(result, False))

            ElseIf result.StartsWith("-") OrElse result.StartsWith("+") Then
                result = OutputCode.FormatCode("§h.CStr(§0)", result)

            ElseIf resultTypeName = "byte()" Then
                result = OutputCode.FormatCode("§h.ByteArrayToString(§0)", result)
            Else
                ' GenerateConversionCS yields either .ToString() under UseCast or the CStr helper.
                result = GenerateConversionCS("string", result)
            End If

        ElseIf targetTypeName = "Date" Then
            ' Numeric and bool sources are treated as a serial date number and converted with
            ' DoubleToDate; everything else goes through CDate.
            If IsAnyOf(resultTypeName, "bool", "byte", "short", "int", "float", "double", "decimal") Then
                result = OutputCode.FormatCode("§h.DoubleToDate(§0)", result)
            Else
                result = OutputCode.FormatCode("§h.CDate(§0)", result)
            End If

        ElseIf assignedSymb.TypeSymbol.Kind = SymbolKind.Enum Then
            Dim targetType2 As String = ConvertSymbolTypeCS(assignedSymb, False, False, False, False)
            If targetType2 = resultTypeName Then
                Return result
            End If

            ' The literal 0 is left uncast because C# converts the constant 0 implicitly to any
            ' enum type.
            If result = "0" Then
                resultTypeName = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(targetTypeName, ProjectItem)

            ElseIf IsAnyOf(resultTypeName, "bool") Then
                ' True maps to -1 and False to 0 before the cast, matching VB6's numeric value of
                ' True.
                result = CastToType(OutputCode.FormatCode("(§0 ? -1 : 0)", result), targetType2)

            ElseIf IsAnyOf(resultTypeName, "byte", "short", "int", "float", "double", "decimal") Then
                result = CastToType(result, targetType2)

            ElseIf resultTypeName = "DateTime" Then
                result = CastToType(OutputCode.FormatCode("§h.DateToDouble(§0)", result), targetType2)
                resultTypeName = "double"

            ElseIf IsAnyOf(resultTypeName, "string", "object") Then
                result = CastToType(OutputCode.FormatCode("§h.CInt(§0)", TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(result, False)), targetType2)

            Else
                result = CastToType(result, targetType2)
            End If

            ' numeric conversions
        ElseIf resultTypeName = "bool" Then
            If IsAnyOf(targetTypeName, "Byte", "Integer", "Long", "Single", "Double", "Currency") Then
                Converter.CoerceBooleanToNumericCS(result, targetTypeName)
            End If

        ElseIf resultTypeName = "byte" Then

        ElseIf resultTypeName = "short" Then
            ' A numeric literal between 0 and 255 needs no cast, since C# converts an in-range
            ' constant implicitly to byte: "200" stays, while "300", "-1" or "x" get a cast.
            If IsAnyOf(targetTypeName, "Byte") AndAlso (Not IsNumeric(result) OrElse CInt(result) < 0 OrElse CInt(result) > 255) Then
                result = CastToType(result, targetTypeName)
            End If

        ElseIf resultTypeName = "int" Then
            If IsAnyOf(targetTypeName, "Byte", "Integer") Then
                result = CastToType(result, targetTypeName)
            End If

        ElseIf resultTypeName = "float" Then
            If IsAnyOf(targetTypeName, "Byte", "Integer", "Long", "Currency") Then
                result = CastToType(result, targetTypeName)
            End If

        ElseIf resultTypeName = "double" Then
            If IsAnyOf(targetTypeName, "Byte", "Integer", "Long", "Single", "Currency") Then
                result = CastToType(result, targetTypeName)
            End If

        ElseIf resultTypeName = "decimal" Then
            If IsAnyOf(targetTypeName, "Byte", "Integer", "Long", "Single", "Double") Then
                result = CastToType(result, targetTypeName)
            End If

        ElseIf resultTypeName = "DateTime" Then
            ' Dates become a double through DateToDouble; narrower numeric targets also get a cast
            ' around that call.
            If targetTypeName = "Double" Then
                result = OutputCode.FormatCode("§h.DateToDouble(§0)", result)

            ElseIf IsAnyOf(targetTypeName, "Byte", "Integer", "Long", "Single", "Currency") Then
                result = CastToType(OutputCode.FormatCode("§h.DateToDouble(§0)", result), targetTypeName)
            End If

        ElseIf isEnum Then
            If IsAnyOf(targetTypeName, "Byte", "Integer", "Long", "Single", "Double", "Currency") Then
                result = CastToType(result, targetTypeName)
            End If
        ElseIf IsAnyOf(resultTypeName, "string", "object", "dynamic") Then
            Select Case targetTypeName
                Case "Byte"
                    result = GenerateConversionCS("byte", result)
                Case "Integer"
                    result = GenerateConversionCS("short", result)
                Case "Long"
                    result = GenerateConversionCS("int", result)
                Case "Single"
                    result = GenerateConversionCS("float", result)
                Case "Double"
                    result = GenerateConversionCS("double", result)
                Case "Currency"
                    result = GenerateConversionCS("decimal", result)
            End Select
        End If

        ' e.g. a short result assigned to Byte became a cast, so the reported type is now the C#
        ' type of Byte.
        If result <> resultBackup Then
            resultTypeName = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(targetTypeName, ProjectItem)
        End If

        Return result

    End Function

    Private Function CastToType(value As String, typeName As String) As String
        Return Converter.CastToTypeCS(value, typeName)
    End Function

    ''' <summary>
    ''' Produces C# condition text, negated when negateIt is set. bool results are negated directly.
    ''' Numbers, enums, dates, strings and objects become a comparison through
    ''' CoerceNumericToBooleanCS, which receives the negate flag; dates pass through DateToDouble
    ''' and strings and objects through CDbl first.
    ''' </summary>
    Private Function ConvertBooleanExpressionCS(arg As VBArgument, Optional negateIt As Boolean = False) As String

        Dim resultTypeName As String = Nothing
        Dim result As String = ConvertExpressionCS(arg, , , resultTypeName)

        Dim isEnum As Boolean

        ' Outer parentheses are removed first, so the "!" test below sees the bare expression.
        result = TranslateHelpersCS.DropParenthesisCS(result)

        isEnum = Converter.IsEnumTypeNameCS(resultTypeName)

        If resultTypeName = "bool" Then
            If negateIt Then
                Dim boolNeg As String = TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(result, False)
                ' A leading "!" on an operand that needs no parentheses is removed rather than
                ' doubled: negating "!done" gives "done", while "a && b" becomes "!(a && b)".
                Dim negRest As String = If(result.StartsWith("!"), result.Substring(1).TrimStart(), Nothing)
                If negRest IsNot Nothing AndAlso TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(negRest, False) = negRest Then
                    result = negRest
                Else
                    result = "!" & boolNeg
                End If
            End If

        ElseIf IsAnyOf(resultTypeName, "byte", "int", "long", "short", "float", "double", "decimal") OrElse isEnum Then
            result = TranslateHelpersCS.CoerceNumericToBooleanCS(result, negateIt)

        ElseIf resultTypeName = "DateTime" Then
            result = TranslateHelpersCS.CoerceNumericToBooleanCS(OutputCode.FormatCode("§h.DateToDouble(§0)", result), negateIt)

        ElseIf IsAnyOf(resultTypeName, "string", "object") Then
            result = TranslateHelpersCS.CoerceNumericToBooleanCS(OutputCode.FormatCode("§h.CDbl(§0)", result), negateIt)
        End If

        result = CheckIgnoreErrorBool(arg, result)

        Return result

    End Function

#End Region

#Region "Convert symbols"

    Private Function ConvertIndicesCS(symbol As VBSymbol, forceCommas As Boolean, Optional indices() As VBArgument = Nothing, Optional assumeDifferentContainer As Boolean = False) As String

        Dim useZeroLBound As Boolean

        If indices Is Nothing Then
            Dim arrRank As Integer = symbol.GetArrayRankPragma(0)

            If symbol.IsUnitializedArray() Then

                If arrRank <= 0 Then
                    arrRank = CInt(symbol.Value)
                End If

                Return New String(","c, arrRank - 1)
            End If

            indices = symbol.ArrayIndices()

            If indices Is Nothing OrElse indices.Length = 0 Then
                If arrRank > 0 Then
                    Return New String(","c, arrRank - 1)
                End If
            End If

            If indices Is Nothing Then Return ""
        End If

        useZeroLBound = symbol.TestModifiers(SymbolModifiers.UseZeroLBound)

        If Not useZeroLBound AndAlso symbol.IsVariant() Then
            If symbol.GetEnumPragma(Of ArrayBoundsOptions)("arraybounds", ArrayBoundsOptions.Unchanged) = ArrayBoundsOptions.ForceZero Then
                useZeroLBound = True
            End If
        End If

        Dim result As String = ""

        For i As Integer = 0 To indices.Length - 1 Step 2

            If i > 0 Then
                result &= ", "
            End If

            Dim lbound As String = Nothing
            Dim ubound As String = Nothing
            Dim ltype As String = Nothing
            Dim utype As String = Nothing
            Dim hasSingleIndex As Boolean

            lbound = ConvertExpressionCS(indices(i), , , ltype)
            ubound = ConvertExpressionCS(indices(i + 1), , , utype)

            ' Both bounds are coerced to VB6 Integer, using the C# type of each converted
            ' expression.
            lbound = Converter.CoerceExpressionCS(lbound, TranslateHelpersCS.ConvertCSharpTypenameToVBNET(ltype, False), "Integer")
            ubound = Converter.CoerceExpressionCS(ubound, TranslateHelpersCS.ConvertCSharpTypenameToVBNET(utype, False), "Integer")

            ' convert to vb6 array here, but not if vb6 array was used in C# too
            If Not symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
                ' The lower bound is forced to 0 only when the C# side does not keep the VB6 array
                ' type.
                If useZeroLBound Then
                    lbound = "0"
                End If
            End If

            ' C# arrays take a length, so a literal 0 lower bound makes the upper bound one
            ' larger: 0 To 9 gives 10.
            hasSingleIndex = IsNumeric(lbound) AndAlso CInt(lbound) = 0

            ' VB6 array types and forceCommas keep both bounds as "lb, ub"; a declaration with no
            ' special modifier keeps "lb To ub".
            If symbol.TestModifiers(SymbolModifiers.UseVB6Array) OrElse forceCommas Then
                result &= OutputCode.FormatCode("§0, §1", lbound, ubound)

            ElseIf hasSingleIndex Then
                result &= IncrementUBound(ubound)

            ElseIf symbol.TestModifiers(SymbolModifiers.UseShiftedBounds) Then

                ' Shifted bounds store the element count ub - lb + 1. For 3 To 7 this gives 5;
                ' lbound "1" leaves ubound as is; lbound 3 with "n" gives n minus 2; lbound -2
                ' gives "n + 3". Non-numeric bounds give "n + 1 - (lb)".
                If IsNumeric(lbound) AndAlso IsNumeric(ubound) Then
                    ubound = CInt(ubound) - CInt(lbound) + 1

                ElseIf lbound = "1" Then

                ElseIf IsNumeric(lbound) AndAlso CInt(lbound) > 0 Then
                    ubound = ubound & " - " & Str(CInt(lbound) - 1)

                ElseIf IsNumeric(lbound) AndAlso CInt(lbound) < 0 Then
                    ubound = ubound & " + " & 1 - CInt(lbound)

                Else
                    ubound = IncrementUBound(ubound) & " - (" & lbound & ")"
                End If

                result &= ubound
            Else
                result &= OutputCode.FormatCode("§0 To §1", lbound, ubound)
            End If

        Next

        ' Used when the result ends up in a different container; the text is then passed through
        ' ConvertConstantExpressionCS.
        If assumeDifferentContainer Then
            result = ConvertConstantExpressionCS(result, False)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Adds value to a bound given as text. Numeric text is summed ("9" gives 10). If reMinusValue
    ''' matches with a "val" equal to value, the matched text is removed instead, so the two cancel.
    ''' Otherwise " + value" is appended.
    ''' </summary>
    Private Function IncrementUBound(ubound As String, Optional value As Integer = 1) As String

        If IsNumeric(ubound) Then
            Return CInt(ubound) + value
        End If

        Dim m As Match = reMinusValue.Match(ubound)
        If m.Success AndAlso CInt(m.Groups("val").Value) = value Then
            Return reMinusValue.Replace(ubound, "")
        End If

        Return ubound & " + " & value.ToString()
    End Function

    ''' <summary>
    ''' Translates GoSub into a goto plus a label to come back to. With pushRequired, the label
    ''' number is pushed on the return stack before jumping; otherwise a skip label is made.
    ''' statIndex is ByRef: after a " " delimiter, the next statement is emitted on the same line
    ''' and the index is advanced, so the caller must not emit it again.
    ''' </summary>
    Public Function ConvertGosubCS(ByRef statIndex As Integer, targetLabel As String, pushRequired As Boolean, Optional ByRef returnLabel As String = Nothing) As String

        Dim stat As VBStatement = ProjectItem.Statements(statIndex)
        Dim result As New StringBuilder

        If pushRequired Then

            ' "next" on the block stack means the GoSub sits inside a For loop, which gets a
            ' warning.
            If ProjectItem.CodeBlockStack.Contains("next") Then
                AppendWarning(VB6WarningID.GosubIntoForLoop)
            End If

            ReturnLabelCount += 1
            returnLabel = OutputCode.FormatCode("§0§1§2", LabelPrefix, returnLabelName, ReturnLabelCount)

            ' The pushed number equals the suffix of returnLabel, e.g. count 4 pushes 4 for the
            ' label ending in 4.
            OutputCode.AppendCode(result, "§0.Push(§1); ", returnStackName, ReturnLabelCount)

        Else
            SkipLabelCount += 1
            returnLabel = OutputCode.FormatCode("§0§1§2", LabelPrefix, skipLabelName, SkipLabelCount)
        End If

        RegisterGeneratedLabel(returnLabel)

        OutputCode.AppendCode(result, "goto §0;", targetLabel)

        ' A space delimiter means the statement continues on the same source line, so the
        ' following statement is appended here; within a single-line If, both delimiter kinds
        ' trigger a warning.
        If stat.Delimiter = " " Then
            statIndex += 1
            OutputCode.AppendCode(result, " §0", ProjectItem.Statements(statIndex).Text.TrimEnd())

            If InsideSingleLineIf Then
                AppendWarning(VB6WarningID.SingleLineIfAfterSingleLineIf, returnLabel)
            End If

        ElseIf stat.Delimiter = ": " Then

            If InsideSingleLineIf Then
                AppendWarning(VB6WarningID.SingleLineIfAfterSingleLineIf, returnLabel)
            End If
        End If

        AppendWarning(VB6WarningID.GosubInArea)

        ' The label goes on its own line after the jump, marking where execution resumes.
        OutputCode.AppendCode(result, "§n§0:§n", returnLabel)

        Return result.ToString()
    End Function

#End Region

End Class
