Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary

Partial Public Class ExpressionConverter

#Region " CSharp "

#Region " Method Overloads in CSharp "

    ''' <summary>
    ''' Finds a suitable candidate to resolve ambiguity among method overloads.
    ''' </summary>
    Private Function FindAppropriateMethodOverloadCS(
                ByVal methodSymb As VBSymbol, ByVal mainArg As VBArgument) As VBSymbol

        ' Store info about each argument. This is to know what arguments are missing,
        ' expressions or variables/name expressions/array access.
        Dim paramCount As Integer = methodSymb.ParametersCount
        Dim argKinds(paramCount - 1) As ArgumentType
        For index As Integer = 0 To mainArg.Operands.Count - 1
            Dim arg As VBArgument = mainArg.Operands(index)
            Dim paramSymb As VBSymbol = Nothing
            Dim isParamArray As Boolean = False
            ' Named arguments don't change the order, no need to handle it
            If arg.Symbol Is VBSymbol.NamedArgument Then
                ' A named argument carries the parameter in operand 0 and the value in operand 1.
                ' Only the value decides whether it counts as a variable or an expression.
                paramSymb = arg.Operands(0).Symbol
                arg = arg.Operands(1)
            ElseIf paramCount > 0 Then
                ' When a param array is present, the param array argument is
                ' always last, but before it, there can be actual parameters.
                If index >= paramCount OrElse
                   (index = paramCount - 1 AndAlso
                    methodSymb.Parameters(index).TestModifiers(SymbolModifiers.ParamArray)) Then
                    If methodSymb.ParametersCount = 0 Then
                        isParamArray = True
                    End If
                Else
                    paramSymb = methodSymb.Parameters(index)
                End If
            End If

            ' Arguments past the declared parameters have no slot to record
            If index >= paramCount Then Continue For

            ' Don't consider missing values
            If arg.Symbol Is VBSymbol.MissingValueSymbol Then
                ' A missing value keeps whatever kind its slot already holds, and is not
                ' classified.
                Continue For
            End If

            ' Only variables, components and parameters can be bound to by-reference parameters.
            If arg.Symbol.IsVariableComponentOrParameter(True) Then
                argKinds(index) = ArgumentType.Variable
            Else
                argKinds(index) = ArgumentType.Expression
            End If
        Next

        ' Now look for the best matching method overload
        Dim overload As VBSymbol = Nothing
        Dim maxMatches As Integer = 0

        For Each currOverload As VBSymbol In Project.ExternalMethodOverloads(methodSymb)
            Dim matches As Integer = 0
            ' Declared outside the loop so its value afterwards shows how the loop ended. A full
            ' run leaves it at argKinds.Length, and any Exit For leaves it lower, which makes the
            ' overload be skipped.
            Dim paramIndex As Integer
            For paramIndex = 0 To argKinds.Length - 1
                Dim kind As ArgumentType = argKinds(paramIndex)
                ' An argument is present at a position this overload has no parameter for. The
                ' loop stops early, so the overload is rejected.
                If kind <> ArgumentType.Missing AndAlso
                   currOverload.ParametersCount <= paramIndex Then
                    Exit For  ' Missing parameter
                End If

                ' Ref parameters are critical: they must match in this case
                If methodSymb.Parameters(paramIndex).IsByrefParameter() Then
                    ' At a by-reference position, a variable argument only fits an overload that
                    ' also takes the parameter by reference. A by-value overload is rejected
                    ' outright.
                    If kind = ArgumentType.Variable Then
                        If Not currOverload.Parameters(paramIndex).IsByrefParameter() Then
                            Exit For
                        Else
                            matches += 1
                        End If
                    ElseIf kind = ArgumentType.Missing AndAlso
                        paramIndex >= currOverload.ParametersCount Then
                        matches += 1
                    End If
                    ' By-reference positions are scored above and must never reach the general
                    ' count below.
                    Continue For
                End If
                ' Missing arguments
                If kind = ArgumentType.Missing Then
                    ' A missing argument where the overload has a required parameter scores
                    ' nothing, but the overload is not rejected.
                    If paramIndex < currOverload.ParametersCount AndAlso
                       Not currOverload.Parameters(paramIndex).IsOptionalParameter() Then
                        Continue For
                    End If
                End If

                matches += 1
            Next

            ' An overload that doesn't fit the arguments is skipped
            If paramIndex < argKinds.Length Then Continue For

            ' Strictly greater keeps the earliest overload on a tie. The first overload that fits
            ' every position is taken even with zero matches.
            If overload Is Nothing OrElse matches > maxMatches Then
                overload = currOverload
                maxMatches = matches

                ' If all the parameters match, we can take this and be done
                If matches = argKinds.Length Then Exit For
            End If
        Next

        ' Nothing when no overload fits every argument position.
        Return overload
    End Function


#End Region ' Method Overloads in CSharp


#Region " Convert Assignment Value CSharp "

    ''' <summary>
    ''' Converts an expression used as right value in an assignment expression
    ''' or as argument in a function or property call.
    ''' Takes into account necessary conversions to scalar, array, class type, 
    ''' and default member access.
    ''' </summary>
    ''' <param name="argText">The text for the argument to check.</param>
    ''' <param name="argKind">The kind of argument (scalar, array, object,...).</param>
    ''' <param name="fromArg">The argument which could be adjusted.</param>
    ''' <param name="toSymb">The symbol to which the argument is assigned.</param>
    ''' <param name="toArg">The argument corresponding to the assignment variable.</param>
    ''' <param name="expressionTypeName">The type name used for the expression which
    ''' must be converted. When an empty string is given, the type name is obtained 
    ''' from the given argument. You can also give a type name directly.</param>
    ''' <param name="coerce">When <c>True</c> search coercion rules between the
    ''' typename where the <paramref name="fromArg"/> appears and the type name of 
    ''' the variable toArg.</param>
    ''' <returns>The adjusted text of the argument.</returns>
    Public Function ConvertAssignmentValueCS(
                    ByVal argText As String, ByVal argKind As ArgumentKind,
                    ByVal fromArg As VBArgument, ByVal toSymb As VBSymbol,
                    Optional ByVal toArg As VBArgument = Nothing,
                    Optional ByRef expressionTypeName As String = "",
                    Optional ByVal coerce As Boolean = False) As String

        ' Obtain the symbol to which we assign from the given expression
        Dim currSb As VBSymbol = ProjectItem.PeekSymbol()
        Dim arg As VBArgument = fromArg

        ' Perform adjustments to the from argument
        Dim lastArg As VBArgument = Nothing
        Dim valueArg As VBArgument = arg.GetRightmostOperand(lastArg)
        Dim valueSymb As VBSymbol = valueArg.Symbol

        ' Return immediately the argument text if no conversion is possible
        If toSymb.SuppressTypeConversion() Then Return argText
        ' Without a type on both sides no conversion can be chosen, so the text is returned
        ' unchanged.
        Dim valueTypeSymbol As VBSymbol = valueSymb.EvalTypeSymbol(ProjectItem)
        If valueTypeSymbol Is Nothing OrElse
           toSymb.EvalTypeSymbol(ProjectItem) Is Nothing Then Return argText

        ' The expression could already have been adjusted
        If argText.StartsWith("new ") Then
            ' A new expression assigned to a variant needs CVar when the single operand has no
            ' built-in variant conversion.
            If toSymb.IsVB6Variant() AndAlso fromArg.Operands.Count = 1 AndAlso
               Not fromArg.Operands(0).Symbol.SupportsVariantConversion(False) Then
                ' An exception: A VB6.CVar made around the new expression
                argText = WrapArgumentText("§h.CVar", argText, Nothing, "")
            End If

            ' Strips the four characters of "new " and any "()", so "new Foo()" is compared as
            ' "Foo" against the target type name.
            Dim rightText As String = argText.Substring(4).Replace("()", "")
            ' This branch reads toArg, so it must be supplied whenever argText starts with "new ".
            Dim toTypeName As String = toArg.GetRightmostOperand().GetTypeName(ProjectItem, Nothing)
            toTypeName = UseProjectNameCS(toArg.GetRightmostOperand().Symbol, toTypeName)

            ' Ensure the types are compatible
            If rightText <> toTypeName AndAlso
               Not IsAnyOf(toTypeName, "dynamic", "variant") Then
                ' Targets of type dynamic or variant accept any object, so they are never cast.
                ' For others a mismatch yields, for example, "(Foo)new Bar()".
                argText = FormatCode("(§0)§1", toTypeName, argText)
            End If

            Return argText
        End If

        If expressionTypeName <> "dynamic" AndAlso valueSymb IsNot Nothing Then
            valueSymb.UsesDynamic(False)
        End If


        Dim typeNameFrom As String = valueSymb.GetTypeNameCS(Project, "", valueArg)
        Dim typeNameTo As String = toSymb.GetTypeNameCS(Project, "", toArg)
        If toSymb.IsArray() Then typeNameTo &= "[]"

        ' Convert CSharp typenames
        typeNameFrom = TranslateHelpersCS.ConvertCSharpTypenameToVBNET(typeNameFrom, False)
        typeNameTo = TranslateHelpersCS.ConvertCSharpTypenameToVBNET(typeNameTo, False)

        ' A type name passed by the caller overrides the one derived from the value symbol.
        If Not String.IsNullOrEmpty(expressionTypeName) Then
            typeNameFrom = TranslateHelpers.ConvertTypeNameToVBNetTypeName(expressionTypeName)
        End If

        ' Every variant spelling collapses to one name, so variant-to-variant assignments match
        ' below and stay unchanged.
        If valueSymb.IsVB6Variant() Then
            typeNameFrom = "VB6Variant"
        ElseIf valueArg.IsVB6Variant() Then
            typeNameFrom = "VB6Variant"
        End If

        If toSymb.IsVB6Variant() Then typeNameTo = "VB6Variant"

        ' Handle OLE_COLOR
        If TranslateHelpers.IsColorType(valueSymb.NetType) OrElse
           TranslateHelpers.IsColorType(typeNameFrom) Then
            ' Color types on either side become OLE_COLOR. FromOleColor or ToOleColor is then
            ' added only when exactly one side is a color.
            typeNameFrom = "OLE_COLOR"
        End If
        If TranslateHelpers.IsColorType(toSymb.NetType) OrElse
           TranslateHelpers.IsColorType(typeNameTo) Then
            typeNameTo = "OLE_COLOR"
        End If

        ' Both sides map to "Image", but only one is a picture type. Renaming that side keeps them
        ' from comparing equal, so a conversion is still chosen.
        If typeNameFrom = "Image" AndAlso
           typeNameTo = "Image" AndAlso
           (IsPictureTypeName(valueSymb.TypeSymbol.FullName) <>
            IsPictureTypeName(toSymb.TypeSymbol.FullName)) Then
            ' Image/Bitmap confusion
            If IsPictureTypeName(valueSymb.TypeSymbol.FullName) Then
                typeNameFrom = "StdPicture"
            Else
                typeNameTo = "StdPicture"
            End If

        ElseIf IsAnyOf(typeNameFrom, "VB.Image", "VB6Image") AndAlso
               typeNameTo = "Image" AndAlso
               IsPictureTypeName(toSymb.TypeSymbol.FullName) Then
            ' VB6Image/Bitmap confusion
            typeNameTo = "StdPicture"
        End If
        If toSymb.NetType Is GetType(Drawing.Icon) Then typeNameTo = "Icon"
        ' Resource references are built as "Properties.Resources." plus a prefix, so the "ico" and
        ' "cur" prefixes identify icon and cursor resources.
        If valueSymb.NetType Is GetType(Drawing.Icon) OrElse
           argText.StartsWith("Properties.Resources.ico") Then typeNameFrom = "Icon"
        If argText.StartsWith("Properties.Resources.cur") Then typeNameFrom = "Cursor"

        ' Check if the expression represents an array
        If valueSymb.IsArray() AndAlso fromArg.GetRightmostOperand().Operands.Count = 0 Then
            ' Only an unindexed array reference is an array value. For example, "Integer()"
            ' becomes "Integer[]".
            typeNameFrom = Regex.Replace(typeNameFrom, "\(\)$", "") & "[]"
        End If
        If toSymb.IsArray() Then
            If toArg Is Nothing OrElse
               toArg.GetRightmostOperand().Operands.Count = 0 Then
                ' Skips names that already end in "]", so "Integer[]" never becomes "Integer[][]".
                If Not typeNameTo.EndsWith("]") Then
                    typeNameTo = Regex.Replace(typeNameTo, "\(\)$", "") & "[]"
                End If
            End If
        End If

        ' Typename match
        If EqualStrings(typeNameFrom.Replace("[", "(").Replace("]", ")"),
                        typeNameTo.Replace("[", "(").Replace("]", ")")) Then
            ' Brackets are mapped to parentheses before comparing, so "Integer[]" and "Integer()"
            ' count as the same type.
            Return argText
        ElseIf typeNameFrom = "VBRUN." & typeNameTo OrElse
               typeNameTo = "VBRUN." & typeNameFrom Then
            ' Same type
            Return argText
        End If

        ' Handle coercion
        If coerce Then
            ' Coercion reads toArg, so coerce must only be True when toArg is supplied.
            Dim toVar As VBArgument = toArg.GetRightmostOperand()
            Dim valueTypeName As String = fromArg.GetRightmostOperand().GetTypeName(ProjectItem, Nothing)
            Dim toTypeName As String = toVar.GetTypeName(ProjectItem, Nothing)

            toTypeName = TranslateHelpers.ConvertTypeNameToVBNetTypeName(toTypeName)
            If Not String.IsNullOrEmpty(expressionTypeName) Then
                valueTypeName = TranslateHelpers.ConvertTypeNameToVBNetTypeName(expressionTypeName)
            End If
            valueTypeName = UseProjectNameCS(fromArg.GetRightmostOperand().Symbol, valueTypeName)
            toTypeName = UseProjectNameCS(toArg.GetRightmostOperand().Symbol, toTypeName)

            If toSymb.NetType Is GetType(Drawing.Icon) Then toTypeName = "Icon"
            If valueSymb.NetType Is GetType(Drawing.Icon) OrElse
               argText.StartsWith("Properties.Resources.ico") Then valueTypeName = "Icon"
            If argText.StartsWith("Properties.Resources.cur") Then valueTypeName = "Cursor"

            ' Bracket-normalised names, so "Long[]" and "Long()" get the same coercion rule.
            Dim valueTypeNameCompare As String = valueTypeName.Replace("[", "(").Replace("]", ")")
            Dim toTypeNameCompare As String = toTypeName.Replace("[", "(").Replace("]", ")")

            argText = CoerceExpressionCS(argText, valueTypeNameCompare, toTypeNameCompare)
        End If


        ' Check if typenames now match
        If typeNameFrom = typeNameTo Then Return argText


        ' Check if specific conversion methods should be appended
        Dim typeFrom As VBSymbol = ProjectItem.FindTypeSymbol(typeNameFrom, Nothing)
        If typeFrom Is Nothing Then
            ' Retries the lookup with the VB6 spelling of the name when the VB.NET spelling finds
            ' no symbol.
            typeFrom = ProjectItem.FindTypeSymbol(TranslateHelpersCS.ConvertCSharpTypenameToVB6(typeNameFrom, False), Nothing)
        End If
        Dim typeTo As VBSymbol = ProjectItem.FindTypeSymbol(typeNameTo, Nothing)
        If typeTo Is Nothing Then
            typeTo = ProjectItem.FindTypeSymbol(TranslateHelpersCS.ConvertCSharpTypenameToVB6(typeNameTo, False), Nothing)
        End If
        ' The same type symbol reached through two spellings, for example with and without a
        ' namespace, needs no conversion.
        If typeFrom IsNot Nothing AndAlso typeFrom Is typeTo Then
            ' Same type, but different object; for example, namespaced type
            Return argText
        End If

        ' Any object can be assigned to Object without conversion.
        If argKind = ArgumentKind.Object AndAlso
           IsAnyOf(typeNameTo, "Object") Then Return argText

        ' Handle typing of Byte() and string conversions
        If IsAnyOf(typeNameFrom, "Byte()", "byte[]") AndAlso
           IsAnyOf(typeNameTo, "String", "String*") Then
            argText = WrapArgumentText("§h.ByteArrayToString", argText, toSymb, "")
            ' expressionTypeName is ByRef, so the caller learns the type of the rewritten
            ' expression.
            expressionTypeName = "string"
        ElseIf IsAnyOf(typeNameFrom, "String", "String*") AndAlso
               IsAnyOf(typeNameTo, "Byte()", "byte[]") Then
            argText = WrapArgumentText("§h.StringToByteArray", argText, toSymb, "")
            expressionTypeName = "byte[]"

            ' Handle date to double conversion
        ElseIf IsAnyOf(typeNameFrom, "Date", "DateTime") AndAlso
                ParseHelpers.IsNumericTypeName(typeNameTo) Then
            argText = GenerateDateToDoubleCS(argText, Nothing)
            expressionTypeName = "double"
        ElseIf typeNameTo = "Date" AndAlso ParseHelpers.IsNumericTypeName(typeNameFrom) Then
            argText = GenerateDoubleToDateCS(argText, Nothing)
            expressionTypeName = "DateTime"
        Else
            ' Now handle comparisons with dates and enumerations
            If ParseHelpers.IsNumericTypeName(typeNameFrom) AndAlso
               IsAnyOf(toSymb.Name, "=", "<>", "<", "<=", ">", ">=") AndAlso toArg IsNot Nothing AndAlso
               toArg.GetRightmostOperand().Symbol.TypeName = "Date" Then
                ' In a comparison whose other operand is a Date, the numeric side is turned into a
                ' date so both operands share a type.
                argText = GenerateDoubleToDateCS(argText, Nothing)
                expressionTypeName = "DateTime"

            ElseIf IsEnumTypeNameCS(typeNameTo) Then
                Dim typeNameCompleteCS As String = typeNameTo
                ' An enum from another project is cast with its full .NET name, since the short
                ' name may not resolve here.
                If typeTo IsNot Nothing AndAlso typeTo.GetProjectSymbol() IsNot Project.Symbol Then
                    typeNameCompleteCS = typeTo.NetName
                End If
                ' Check if cast is necessary
                If Not argText.StartsWith("(" & typeNameCompleteCS & ")") Then
                    ' Skipped when the text already starts with the same cast, so casts are never
                    ' doubled.
                    argText = FormatCode("(§0)§1", typeNameCompleteCS, TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(argText, False))
                    expressionTypeName = typeNameCompleteCS
                End If

            ElseIf IsEnumTypeNameCS(typeNameFrom) AndAlso
                   IsAnyOf(typeNameTo, "byte", "short", "int", "integer", "float", "single", "double", "decimal") Then

                If Not argText.StartsWith("(" & typeNameTo & ")") Then
                    typeNameTo = TranslateHelpersCS.ConvertVBNETToCSharpTypeNameCS(typeNameTo)
                    argText = FormatCode("(§0)§1", typeNameTo, TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(argText, False))
                    expressionTypeName = typeNameTo
                End If

            ElseIf toSymb.IsVB6Variant() AndAlso
                   Not valueSymb.IsScalar(True) AndAlso Not valueSymb.IsVB6Variant() AndAlso
                   Not valueSymb.TypeSymbol.SupportsVariantConversion(False) Then

                ' An array target gets CVarArray, and any other target gets CVar.
                If toArg IsNot Nothing AndAlso toArg.IsArray() Then
                    argText = WrapArgumentText("§h.CVarArray", argText, toSymb, "")
                Else
                    argText = WrapArgumentText("§h.CVar", argText, toSymb, "")
                    ' A Type -> Variant conversion is reported by VB6
                    If valueSymb.TypeSymbol.Kind = SymbolKind.Type Then
                        ' A user-defined Type stored in a Variant gets a warning in the output.
                        CodeGenerator.AppendWarning(VB6WarningID.SpecifyValue)
                    End If
                End If

            ElseIf toSymb.IsVB6Variant() AndAlso
                   toSymb.IsArray() AndAlso argText.StartsWith("Array6(") AndAlso
                   valueSymb.Name = "Array" Then
                ' A VB6 array (i.e. Array()) to variant
                argText = WrapArgumentText("§h.CVarArray", argText, Nothing, "")

            ElseIf toSymb.IsVB6Variant() AndAlso
                   argText = "null" Then

                ' A null reference assigned to a variant
                argText = "VB6Variant.Nothing"

            ElseIf (valueSymb.IsVB6Variant() OrElse typeNameFrom = "VB6Variant") AndAlso
                   typeNameTo = "Boolean" AndAlso currSb.GetBooleanPragma("nullsupport", False) AndAlso
                   Not ParseHelpers.IsBooleanOperator(toSymb.Name) Then

                ' Generate a Boolean conversion
                argText = WrapArgumentText("§h.CBool", argText, toSymb, "")

            ElseIf valueSymb.IsVB6Variant() AndAlso
                   toSymb.IsEnumValue() Then

                ' Variants assigned to enum values go through CInt, since enums hold integral
                ' values.
                argText = WrapArgumentText("§h.CInt", argText, toSymb, "")

            ElseIf toSymb.IsEnumValue() AndAlso
                   Regex.IsMatch(argText, "^\w+\.(IIf|Choose)\(", RegexOptions.IgnoreCase) Then

                ' Enclose the typical "ByVal selected As Integer = Choose(option, val1, val2, val3)"
                argText = WrapArgumentText("§h.CInt", argText, toSymb, "")

            ElseIf valueSymb.IsVB6Variant() AndAlso
                   Not toSymb.IsVB6Variant() AndAlso
                   toSymb.Kind = SymbolKind.Parameter AndAlso toSymb.IsArray() Then

                ' Variant to array conversion; dynamic in C#
                TranslateHelpers.AppendValueSuffix(argText)

            ElseIf valueSymb.IsVB6Variant() AndAlso
                   Not fromArg.IsArray() AndAlso Not toSymb.IsVB6Variant() AndAlso
                   (toArg Is Nothing OrElse Not toArg.IsArray()) AndAlso
                   Not toSymb.TypeSymbol.SupportsVariantConversion(False) Then
                ' From variant to type specific conversion

                TranslateHelpers.AppendValueSuffix(argText)

            ElseIf fromArg.IsLateBoundVariantMember(currSb, False) AndAlso
                   Not toSymb.IsVB6Variant() AndAlso toArg IsNot Nothing AndAlso
                   toArg.IsArray() AndAlso toSymb.TypeSymbol.SupportsVariantConversion(False) Then

                ' From late bound member to array => Implies a downcast
                ' Wrap the array conversion with CVar()
                argText = WrapArgumentText("§h.CVar", argText, toSymb, "")

            ElseIf fromArg.IsLateBoundVariantMember(currSb, False) AndAlso
                   Not toSymb.IsVB6Variant() AndAlso
                   Not toSymb.IsScalar(True) AndAlso toSymb.TypeSymbol.SupportsVariantConversion(False) Then

                ' From late bound member to (non scalar) => Implies a downcast
                argText = WrapArgumentText("§h.CVar", argText, toSymb, "")

            ElseIf fromArg.IsLateBoundVariantMember(currSb, False) AndAlso
                   toSymb.IsScalar(True) Then

                ' From property of type dynamic
                If Not toSymb.IsEnumValue() AndAlso Not IsAnyOf(toSymb.TypeName, "Integer", "Long") Then
                    ' Integer, Long and enum targets go through CInt, and other scalars through
                    ' CVar.
                    argText = WrapArgumentText("§h.CVar", argText, toSymb, "")
                Else
                    argText = WrapArgumentText("§h.CInt", argText, toSymb, "")
                End If

            ElseIf toSymb.IsEnumValue() AndAlso
                    fromArg.IsVB6Variant() AndAlso Not argText.StartsWith("CInt(") Then

                argText = WrapArgumentText("§h.CInt", argText, Nothing, "")

            ElseIf IsAnyOf(typeNameFrom, "Icon", "Cursor") AndAlso
                    IsPictureTypeName(typeNameTo) Then
                argText &= ".ToBitmap()"
            ElseIf IsPictureTypeName(typeNameFrom) AndAlso
                    typeNameTo = "Icon" Then
                argText = WrapArgumentText("§h.BitmapToIcon", argText, Nothing, "")
            ElseIf typeNameTo = "Icon" AndAlso StartsEndsWith(argText, FormatCode("§h.LoadPicture("), ")") Then
                ' Only a single-argument LoadPicture call is rewritten, with the helper call
                ' before its parenthesis replaced by an Icon construction. A call with a comma is
                ' left as it is.
                Dim tokens As String() = ParseHelpers.GetTokens(argText, True)
                If ParseHelpers.FindToken(tokens, 0, ",") < 0 Then
                    argText = "new System.Drawing.Icon" & argText.Substring(argText.IndexOf("("c))
                End If

            ElseIf typeNameFrom = "Icon" AndAlso
                    IsAnyOf(typeNameTo, "Integer", "Long", "Double") Then
                ' From Icon to Handle (rarely)
                argText &= ".Handle"

            ElseIf typeNameTo.Contains("FormWindowState") AndAlso
                   IsAnyOf(argText, "VBA.VbFileAttribute.vbNormal", "FileAttribute.Normal") Then
                ' A file-attribute vbNormal given where a form window state is expected is
                ' rewritten to the window-state constant of the same name.
                argText = "VBRUN.FormWindowStateConstants.vbNormal"

            ElseIf typeNameTo = "OLE_COLOR" AndAlso typeNameFrom <> "OLE_COLOR" Then
                argText = WrapArgumentText("§h.FromOleColor", argText, toSymb, "")

            ElseIf typeNameTo <> "OLE_COLOR" AndAlso typeNameFrom = "OLE_COLOR" Then
                argText = WrapArgumentText("§h.ToOleColor", argText, toSymb, "")

            ElseIf argKind = ArgumentKind.Scalar AndAlso typeNameFrom = "Object" AndAlso
                   TranslateHelpers.GetDefaultMemberArgument(argText) Is Nothing Then
                ' A scalar is expected, but an object is produced
                If currSb.RequiresDefaultMemberSupport(False) Then
                    ' A scalar is expected but an object is produced, so its default member is
                    ' read when the current symbol requires default member support.
                    argText = TranslateHelpers.WrapGetDefaultMember(argText)
                Else
                    If valueSymb IsNot Nothing AndAlso valueSymb.CannotContainObjectReferences() Then
                        ' Values that cannot hold object references need no default member access.
                        Return argText
                    End If
                    CheckMissingGetDefaultMember(currSb, argText)
                End If

            ElseIf IsPictureTypeName(typeNameTo) Then
                ' Appends the default member only when its type matches the picture type of the
                ' target.
                Dim defaultSymb As VBSymbol = valueSymb.TypeSymbol.GetDefaultSymbol(Nothing, False)
                If defaultSymb IsNot Nothing AndAlso defaultSymb.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso
                   defaultSymb.TypeSymbol.NetName = toSymb.TypeSymbol.NetName Then
                    ' We have a default member which must be adjusted
                    argText &= "." & defaultSymb.NetName
                End If

            Else
                Dim defaultMemberSymb As VBSymbol = valueSymb.TypeSymbol.GetDefaultSymbol(Nothing, False)
                If defaultMemberSymb IsNot Nothing AndAlso
                   defaultMemberSymb.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso
                   ParseHelpers.IsScalarVB6Type(defaultMemberSymb.TypeSymbol.Name) AndAlso
                   ParseHelpers.IsScalarVB6Type(typeNameTo) Then
                    ' Appends the default member only when both it and the target are VB6 scalar
                    ' types.
                    argText = argText & "." & defaultMemberSymb.NetName
                End If
            End If
        End If

        ' When no rule applies, the text is returned unchanged.
        Return argText
    End Function

    ''' <summary>
    ''' Generates a conversion expression to convert a double
    ''' into a Visual Basic Date.
    ''' </summary>
    ''' <param name="argText">The argument containing the double value.</param>
    ''' <returns>The converted expression.</returns>
    Protected Function GenerateDoubleToDateCS(ByVal argText As String,
                                              Optional ByVal toSymb As VBSymbol = Nothing) As String
        ' Check for 0 values
        If argText = "0" Then Return FormatCode("§h.EmptyDate")

        ' Generate the standard expression
        Return WrapArgumentText("§h.DoubleToDate", argText, toSymb, "")
    End Function

    ''' <summary>
    ''' Generates a conversion expression to convert a Visual Basic Date
    ''' into a double.
    ''' </summary>
    ''' <param name="argText">The argument containing the Visual Basic date.</param>
    ''' <returns>The converted expression.</returns>
    Protected Function GenerateDateToDoubleCS(ByVal argText As String,
                                              Optional ByVal toSymb As VBSymbol = Nothing) As String
        ' Check for 0 values
        If IsAnyOf(argText, "EmptyDate6", FormatCode("§h.EmptyDate")) Then
            ' The empty date maps back to the literal 0, mirroring GenerateDoubleToDateCS.
            Return "0"
        End If
        ' Check for create VB6 date constants
        If argText.StartsWith(TranslateHelpers.VB6HelpersClassName & ".DateConst(") Then
            ' A date constant keeps its arguments and only the helper method name is replaced.
            Return Regex.Replace(argText, "^\w+\.DateConst", FormatCode("§h.DateToDouble"))
        End If

        ' Check for an already adjusted text: DateToDouble(cast(variableReference)) 
        If Regex.IsMatch(argText, "^((\(\w+)\))?\s*\w+\.DateToDouble\(\w+\)") Then
            ' Text already in DateToDouble form, with or without a cast in front, is returned as
            ' it is so it is not wrapped twice.
            Return argText
        End If

        argText = TranslateHelpersCS.EmbedInParenthesisIfNecessaryCS(argText, False)

        ' Generate the standard expression
        Return WrapArgumentText("§h.DateToDouble", argText, toSymb, "")
    End Function

    ''' <summary>
    ''' Casts the enum side to int only when the other side is a variant or a late-bound member.
    ''' Between plain enums and numbers nothing is changed.
    ''' </summary>
    Private Sub WrapEnumIfWithVariantCS(ByRef argText1 As String, ByRef argText2 As String,
                                        ByVal arg1 As VBArgument, ByVal arg2 As VBArgument)

        ' Perform adjustments to the from argument
        Dim valueSymb As VBSymbol = arg1.GetRightmostOperand().Symbol
        Dim referenceSymb As VBSymbol = arg2.GetRightmostOperand().Symbol

        ' Obtain the symbol to which we assign from the given expression
        Dim currSb As VBSymbol = ProjectItem.PeekSymbol()

        If valueSymb.IsEnumValue() AndAlso
           Not argText1.StartsWith("(int)") AndAlso Not argText1.StartsWith("(Int32)") Then

            If Not argText2.Contains("CVar6(") AndAlso
               Not arg2.IsVB6Variant() AndAlso
               Not arg2.IsLateBoundVariantMember(currSb, False) Then
                Exit Sub
            End If
            ' The int prefix is applied to the enum side, never to the variant side.
            argText1 = PrefixArgumentTextCS("(int)", argText1, Nothing)

        ElseIf referenceSymb.IsEnumValue() AndAlso
               Not argText2.StartsWith("CInt(") Then
            If Not argText1.Contains("CVar6(") AndAlso
                Not arg1.IsVB6Variant() AndAlso
                Not arg1.IsLateBoundVariantMember(currSb, False) Then
                Exit Sub
            End If
            argText2 = PrefixArgumentTextCS("(int)", argText2, Nothing)
        End If
    End Sub

    Private Function CanBePassedByReferenceCS(ByVal argText As String, ByVal arg As VBArgument) As Boolean
        If TranslateHelpersCS.StartsWithRefOrOut(argText) Then
            ' Both "ref " and "out " are four characters long, so Substring(4) removes either
            ' prefix.
            argText = argText.Substring(4)
        End If

        ' Text ending in ")" is a call or a cast, and neither can be passed by reference.
        If argText.EndsWith(")") Then Return False
        If IsAnyOf(argText, "", "this", "base") OrElse
           TranslateHelpersCS.IsLiteralValueCS(argText) Then Return False
        If argText.StartsWith("(") AndAlso Not argText.EndsWith(")") Then Return False

        If arg Is Nothing Then
            ' We have to use the string pattern to check this.
            Return Regex.IsMatch(argText, "^[A-Za-z_]\w*(\[.+\])?$")
        End If

        ' Check the argument and its symbolic info
        arg = arg.GetRightmostOperand()
        Dim varSymb As VBSymbol = arg.Symbol

        ' Without a symbol, the argument is never treated as passable by reference.
        If varSymb Is Nothing Then Return False

        ' Check for component arrays
        If varSymb.Kind = SymbolKind.Component AndAlso
           varSymb.IsArray() AndAlso arg.Operands.Count > 0 Then Return False

        ' Check for auto-instancing variables
        If varSymb.IsKindOf(SymbolKind.ClassVar, SymbolKind.LocalVar) AndAlso
           varSymb.IsAutoInstancing() AndAlso
           varSymb.GetBooleanPragma("autonew", False) Then Return False
        ' Check for property autocreation
        If varSymb.Kind = SymbolKind.Class AndAlso
           varSymb.GetBooleanPragma("autoproperty", False) Then Return False

        ' Check for fixed strings
        If varSymb.IsFixedString() Then Return False

        ' Check for type members, which cannot be passed by ref
        If varSymb.Kind = SymbolKind.TypeItem Then Return False

        ' In any other case, only variables can be passed by reference
        Return varSymb.IsVariableComponentOrParameter(True)
    End Function

#End Region ' Convert Assignment Value CSharp 


#Region " Resource Definitions Access "

    ''' <summary>
    ''' Generates a reference to a Visual Basic 6 resource file object.
    ''' </summary>
    ''' <param name="prefix">The prefix to use for the resource.</param>
    ''' <param name="resId">The resource ID for the resource.</param>
    ''' <returns>The converted resource reference.</returns>
    Private Function GenerateResourceReferenceCS(ByVal prefix As String,
                                               ByVal resId As Object) As String

        ' For example, prefix "ico" with resource ID 101 gives "Properties.Resources.ico101".
        Return FormatString("Properties.Resources.§0§1", prefix, resId)
    End Function

#End Region ' Resource Definitions Access


#Region " Namespace/Type conflict resolution "

    ''' <summary>
    ''' Prefixes an unqualified type name with the name of the project that defines it, when that is
    ''' not the current project.
    ''' </summary>
    Public Function UseProjectNameCS(ByVal symbol As VBSymbol, ByVal text As String) As String
        Dim type As VBSymbol = symbol.TypeSymbol

        ' Never use the project name with VB6 specific types
        If IsAnyOf(text, "Boolean", "Byte", "Integer", "Long", "Single", "Double",
                   "Currency", "Decimal", "Object", "Variant", "Form", "MDIForm", "Control") Then
            ' VB6 built-in names are never qualified.
            Return text
        End If

        ' Check for defined types in the VB6 COM Library and the standard OLE
        ' stuff defined in stdole.
        If (type IsNot Nothing AndAlso
            (type.NetName.StartsWith(ExternalObjectsHelpers.LibraryNamespace & ".") OrElse
             type.FullName.StartsWith("stdole."))) OrElse
                IsAnyOf(text, "Collection6") Then
            ' Types from the VB6 library namespace or stdole, and Collection6, are never
            ' qualified.
            Return text
        End If

        ' Avoid global namespace
        If type IsNot Nothing AndAlso type.Kind <> SymbolKind.PrimitiveType AndAlso
           Not text.Contains(".") Then
            Dim projectSymbCS As VBSymbol = type.GetProjectSymbol()
            If projectSymbCS IsNot Nothing AndAlso projectSymbCS IsNot Project.Symbol Then
                text = FormatCode("§0.§1", type.GetProjectSymbol().NetName, text)
            End If
        End If

        Return text
    End Function

#End Region ' Namespace/Type conflict resolution


    Public Sub AdjustExpressionForAssignment(ByVal arg As VBArgument,
                                             ByVal toSymb As VBSymbol)

        ' Check if there is something to do
        If arg.Operands.Count = 0 Then Return

        ' Process any operand first
        For Each operand As VBArgument In arg.Operands
            ' Children are adjusted first, depth-first, each using the parent operator symbol as
            ' its target.
            AdjustExpressionForAssignment(operand, arg.Symbol)
        Next

        ' Check the arguments
        If toSymb IsNot Nothing AndAlso arg.Symbol.Name = "+" AndAlso
           arg.Operands.Count = 2 Then

            Dim varTypeName As String = toSymb.EvalInferredTypeName(ProjectItem, Nothing)
            Dim typeName1 As String = arg.Operands(0).Symbol.TypeName
            Dim typeName2 As String = arg.Operands(1).Symbol.TypeName

            ' If we have a literal, it would guide the result
            If typeName1 = "" AndAlso
               arg.Operands(0).Symbol.Kind = SymbolKind.Literal AndAlso
               arg.Operands(0).Symbol.NetType IsNot GetType(String) Then typeName1 = "Integer"
            ' A non-string literal without a type name counts as Integer, so "s + 1" stays
            ' numeric.
            If typeName2 = "" AndAlso
               arg.Operands(1).Symbol.Kind = SymbolKind.Literal AndAlso
               arg.Operands(1).Symbol.NetType IsNot GetType(String) Then typeName2 = "Integer"

            ' A String target with no numeric operand turns "+" into concatenation. A numeric
            ' target forces a true addition.
            If varTypeName = "String" AndAlso
               Not ParseHelpers.IsNumericTypeName(typeName1) AndAlso
               Not ParseHelpers.IsNumericTypeName(typeName2) Then
                ' We need a concatenation operator (&) instead
                ' of just the plus operator (+)
                arg.Symbol = VBSymbol.ConcatenationOperator

            ElseIf IsAnyOf(varTypeName, "Byte", "Integer", "Long", "Single", "Double") Then
                ' A numeric result needs a real addition
                arg.Symbol = VBSymbol.SurelyAdditionSymbol
            End If
        End If
    End Sub


#End Region ' CSharp


End Class
