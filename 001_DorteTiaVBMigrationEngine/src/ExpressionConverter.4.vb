' Turns the operands of a VB6 call or index expression into the C# argument list text for that
' call, including the surrounding brackets or parentheses. The method first may swap the target
' symbol for a dedicated VBA overload, pads missing optional arguments, and may pick a better
' external overload along with its default values. It then converts each argument: value coercion,
' index shifting, default filling and ByRef handling. ByRef arguments that cannot be passed
' directly go through numbered temporary variables, whose declaration and write-back code is
' appended to state shared on ProjectItem. Both mainArg.Operands and the ByRef methodSymb are
' changed, so the caller sees the padded operand list and the replaced symbol.
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary

Partial Public Class ExpressionConverter

    ''' <summary>
    ''' Returns the argument text already wrapped in "[...]" or "(...)", or an empty string when no
    ''' wrapping applies. methodSymb is ByRef because a remapped overload or a best-fit symbol must
    ''' also be used by the caller to emit the method name.
    ''' </summary>
    Private Function ConvertMethodArgumentsCS(mainArg As VBArgument, ByRef methodSymb As VBSymbol, Optional methodArg As VBArgument = Nothing) As String

        'map the type names of all arguments
        For Each paramSymb In methodSymb.Parameters
            ' Parameter type symbols are resolved up front because the coercion and ByRef checks
            ' below read TypeName, NetType and enum information from them.
            paramSymb.EvalTypeSymbol(ProjectItem)
        Next

        ' overloadsForOptional and overloadsForByVal are read here but not used later; the later
        ' checks call the method symbol directly.
        Dim overloadsForOptional As Boolean = methodSymb.MustGenerateOverloadsForOptional()
        Dim useOutParams As Boolean = methodSymb.GetCSharpOption("UseOut")
        Dim overloadsForByVal As Boolean = methodSymb.GetCSharpOption("OverloadsForByval")
        ' Starts empty so that Array.IndexOf below simply finds nothing when the method carries no
        ' translate attribute.
        Dim suppressDefaultMemberConversion() As String = {}

        'build list of parameters to suppress default member conversion for
        Dim trans As VB6TranslateAttribute = TryCast(methodSymb.Value, VB6TranslateAttribute)
        If trans IsNot Nothing Then
            ' The attribute lists zero-based argument indexes as comma-separated text, e.g. "0,2";
            ' they are later matched against CStr(index).
            suppressDefaultMemberConversion = trans.SuppressDefaultMemberConversion.Split(","c)
        End If

        'convert name of known overloads in the VBA namespace
        If methodSymb.TestModifiers(SymbolModifiers.External) AndAlso methodSymb.ParentSymbol.FullName.StartsWith("VBA.") AndAlso mainArg.Operands.Count > 0 Then
            ' These receive the type name produced while converting an operand; the argument text
            ' itself is thrown away.
            Dim arg0 As String = Nothing, arg2 As String = Nothing
            Select Case methodSymb.Name
                Case "InStr", "InStrB" 'InStr has optional param at start
                    ConvertArgumentCS(mainArg.Operands(0), ArgumentKind.Value, Nothing, Nothing, arg0)

                    ' With more than two operands and a numeric or enum first operand, the leading
                    ' optional start position was supplied, so the "_1" variant is used; otherwise
                    ' the "_2" variant is used.
                    If mainArg.Operands.Count > 2 AndAlso (ParseHelpers.IsNumericTypeName(TranslateHelpersCS.ConvertCSharpTypenameToVBNET(arg0, False)) OrElse IsEnumTypeNameCS(arg0)) Then
                        methodSymb = ProjectItem.FindSymbol("_" & methodSymb.Name & "_1", Nothing, False, Nothing, "")
                    Else
                        methodSymb = ProjectItem.FindSymbol("_" & methodSymb.Name & "_2", Nothing, False, Nothing, "")
                    End If
                Case "String" 'String needs full mapping of arguments
                    methodSymb = ProjectItem.FindSymbol("_String_Object", Nothing, False, Nothing, "")
                Case "IIf" 'IIf needs full mapping of return type
                    ConvertArgumentCS(mainArg.Operands(1), ArgumentKind.Value, Nothing, Nothing, arg0)
                    ConvertArgumentCS(mainArg.Operands(2), ArgumentKind.Value, Nothing, Nothing, arg2)
                    Dim retType As String = "Variant"
                    ' The return type is narrowed only when both branches have the same scalar
                    ' type. For example, Long and Long selects "_IIf_Long", while Long and String
                    ' falls back to "_IIf_Variant".
                    If ParseHelpers.IsScalarVB6Type(arg0) AndAlso arg0 = arg2 Then retType = arg0
                    methodSymb = ProjectItem.FindSymbol("_" & methodSymb.Name & "_" & retType, Nothing, False, Nothing, "")
                Case "Choose" 'Choose uses valueparams
                    methodSymb = ProjectItem.FindSymbol("_Choose_Object", Nothing, False, Nothing, "")
                Case "Seek" 'Seek uses valueparams
                    'only use new variant function if seek is used as a statement and Value param is suppressed
                    If mainArg.Operands.Count = 2 Then methodSymb = ProjectItem.FindSymbol("_Seek_Sub", Nothing, False, Nothing, "")
                Case "CurDir" 'CurDir has optional param at start
                    ConvertArgumentCS(mainArg.Operands(0), ArgumentKind.Value, Nothing, Nothing, arg0)
                    ' A single operand that is not a String goes to the object overload.
                    If mainArg.Operands.Count = 1 AndAlso TranslateHelpersCS.ConvertCSharpTypenameToVBNET(arg0, False) <> "String" Then
                        methodSymb = ProjectItem.FindSymbol("_CurDir_Object", Nothing, False, Nothing, "")
                    End If
                Case "Len", "LenB" 'overload for len(type udt)
                    If mainArg.Operands.Count = 1 Then
                        Dim smb As VBSymbol = mainArg.Operands(0).Symbol
                        ' A single operand whose type resolves to a user-defined Type selects the
                        ' UDT-specific length overload.
                        If smb.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso smb.TypeSymbol.Kind = SymbolKind.Type Then
                            methodSymb = ProjectItem.FindSymbol("_Len_UDT", Nothing, False, Nothing, "")
                        End If
                    End If
                Case "AppActivate" 'AppActivate the ability to pass string or int, so we need an overload to cast to int
                    methodSymb = ProjectItem.FindSymbol("_AppActivate_Object", Nothing, False, Nothing, "")
                Case "Remove", "Add", "Item", "" 'misc -> if target is overloaded on default member of a collection use that instead
                    If methodSymb.ParentSymbol.Name = "Collection" Then
                        ' An empty name means the collection's default member, which maps to
                        ' "_Item_Object"; for example, "Add" maps to "_Add_Object". The Item
                        ' variant is then flagged Default, so the end of this method wraps its
                        ' arguments in brackets.
                        Dim mbrName As String = "_" & IIf(methodSymb.Name.Length > 0, methodSymb.Name, "Item") & "_Object"
                        methodSymb = methodSymb.ParentSymbol.Symbols(mbrName)
                        If mbrName.Contains("Item") Then methodSymb.SetModifiers(SymbolModifiers.Default)
                    End If
            End Select

        ElseIf methodSymb.IsExternal() AndAlso methodSymb.TestModifiers(SymbolModifiers.Out) AndAlso methodSymb.Name = "Line" AndAlso mainArg.Operands.Count > 4 Then
            'special case: line VB6 has full overload
            methodSymb = ProjectItem.FindSymbol("_Line_6", Nothing, False, Nothing, "")
        End If

        Dim result As String = ""

        Dim paramCount As Integer = methodSymb.ParametersCount
        ' This value is the highest zero-based argument index that must be present, not a count.
        ' The padding loop below fills up to and including it.
        Dim minParamCount As Integer = methodSymb(ProjectItem, True, True)
        Dim stringIndexSymb As VBSymbol = Nothing
        ' An array variable indexed directly has no parameters. A synthetic Long "index" symbol
        ' stands in so that each index can still be coerced.
        If methodSymb.IsVariableComponentOrParameter(False) AndAlso methodSymb.IsArray() Then
            'special case: calling an indexer on an array
            stringIndexSymb = New VBSymbol("index", SymbolKind.Parameter, Nothing, Nothing)
            stringIndexSymb.TypeName = "Long"
            stringIndexSymb.EvalTypeSymbol(ProjectItem)
            ' For a rank-2 array this gives 1, so indexes 0 and 1 must be present; for a rank-0
            ' array it is clamped to 0.
            minParamCount = Math.Max(methodSymb.ArrayRank() - 1, 0)
        End If

        ' handle specific named parameter: add missing VB6 optional params as missing args
        If Not methodSymb.IsLateBoundMethod() AndAlso methodSymb.ParametersCount > 0 AndAlso Not methodSymb.LastParameter.TestModifiers(SymbolModifiers.ParamArray) Then

            ' This collects the parameter name covered by each supplied operand: the given name
            ' for a named argument, or the parameter at that position for a positional one.
            Dim namesFound As New StringDictionary(Of Boolean)
            Dim hasNamedParam As Boolean = False
            For i As Integer = 0 To mainArg.Operands.Count - 1
                Dim arg As VBArgument = mainArg.Operands(i)
                If arg.Symbol Is VBSymbol.NamedArgument Then
                    namesFound.Add(arg.Operands(0).Symbol.Name, False)
                    hasNamedParam = True
                ElseIf i < methodSymb.ParametersCount Then
                    namesFound.Add(methodSymb.Parameters(i).Name, False)
                End If
            Next

            If hasNamedParam Then
                'adjust the minimum parameter count to take all named 
                'parameters into account
                Dim minImplParamCount = minParamCount
                ' When optional overloads are generated, the limit becomes the highest-index
                ' parameter actually supplied. Every parameter before it must then be given
                ' explicitly, so that one overload matches.
                If methodSymb.MustGenerateOverloadsForOptional Then
                    For i As Integer = methodSymb.ParametersCount - 1 To 0 Step -1
                        If namesFound.ContainsKey(methodSymb.Parameters(i).Name) Then
                            minImplParamCount = i
                            Exit For
                        End If
                    Next
                End If

                ' Each parameter up to the limit that was not supplied is added as a named
                ' argument with a missing value. The conversion loop then emits it as "name:
                ' default".
                For iParam As Integer = 0 To minImplParamCount
                    Dim paramSymb = methodSymb.Parameters(iParam)
                    If Not namesFound.ContainsKey(paramSymb.Name) Then
                        mainArg.Operands.Add(New VBArgument(VBSymbol.NamedArgument,
                            New VBArgument(paramSymb, ArgumentKind.Value), New VBArgument(VBSymbol.MissingValueSymbol, ArgumentKind.Value)))
                    End If
                Next
            ElseIf mainArg.Operands.Count - 1 < minParamCount Then
                For iParam As Integer = mainArg.Operands.Count To minParamCount
                    mainArg.Operands.Add(New VBArgument(VBSymbol.MissingValueSymbol, ArgumentKind.Value))
                Next
            End If
        End If


        'has conversion removed the need for default values procesing?
        Dim adjustedForMissing As Boolean = False

        'get optional argument values
        Dim defaultValues() As Object = Nothing
        ' Non-external methods get no default-value table, so their missing arguments take the
        ' default written in the converted parameter declaration.
        If Not methodSymb.IsExternal Then
        ElseIf Project.ExternalMethodOverloads.ContainsKey(methodSymb) Then
            'get the best overload method to actually call (handles VB6/VBA overload conversion in .Net)
            'Also handle named parameters that do no correspond to the VB6 name
            Dim bestFitSmb As VBSymbol = FindAppropriateMethodOverloadCS(methodSymb, mainArg)
            ' The defaults of the original VB6 symbol are kept even after switching to the
            ' best-fit overload. adjustedForMissing tells the loop to use them, and to stop at
            ' operands beyond the new overload's parameters.
            If bestFitSmb IsNot methodSymb Then
                Solution.ParametersDefaultValues.TryGetValue(methodSymb, defaultValues)
                methodSymb = bestFitSmb
                paramCount = methodSymb.ParametersCount
                adjustedForMissing = True
            End If
        Else
            Solution.ParametersDefaultValues.TryGetValue(methodSymb, defaultValues)
        End If

        ' The operand count is read on each pass and includes any missing-value operands added
        ' above.
        For index As Integer = 0 To mainArg.Operands.Count - 1

            Dim arg As VBArgument = mainArg.Operands(index)
            Dim paramSymb As VBSymbol = Nothing
            Dim paramName As String = ""

            Dim isParamArrayArg As Boolean = False


            ' A named argument carries the parameter symbol in operand 0 and the value in operand
            ' 1. Conversion continues on the value only, and the C# name is emitted as a prefix at
            ' the end.
            If arg.Symbol Is VBSymbol.NamedArgument Then
                paramSymb = arg.Operands(0).Symbol
                paramName = paramSymb.NetName
                arg = arg.Operands(1)
            ElseIf paramCount > 0 Then
                ' Past the last parameter, or at a trailing ParamArray, no parameter symbol is
                ' assigned, so such arguments skip the type coercion below. Only methods without
                ' parameters or late-bound methods flag them as ParamArray arguments.
                If index >= paramCount OrElse (index = paramCount - 1 AndAlso methodSymb.Parameters(index).TestModifiers(SymbolModifiers.ParamArray)) Then
                    If methodSymb.ParametersCount = 0 OrElse methodSymb.IsLateBoundMethod() Then
                        isParamArrayArg = True
                    End If
                Else
                    paramSymb = methodSymb.Parameters(index)
                End If
            End If

            'get code for this argument
            Dim argv As String = ""
            Dim argvt As String = ""
            ' A ")(" operand separates index groups. It becomes "][" and suppresses the comma on
            ' both sides, so operands a, ")(", b end up as "[a][b]" after the final bracket
            ' wrapping.
            If arg.Symbol.Name = ")(" Then
                argv = "]["
            ElseIf arg.Symbol IsNot VBSymbol.MissingValueSymbol Then
                ' The argument expression is adjusted for its target parameter before it is
                ' converted to text.
                AdjustExpressionForAssignment(arg, paramSymb)
                argv = ConvertArgumentCS(arg, arg.Kind, Nothing, Nothing, argvt)
            ElseIf adjustedForMissing AndAlso index >= methodSymb.ParametersCount Then
                'beyond the known parameters...  /NOTE: This is done for the method caller, so no point in convert them here)
                Exit For
            End If

            Dim addedConversion As Boolean = False

            'unwrap default members for passing ByVal (only if scalar where suppressed by conveting the parent array symbol)
            If TranslateHelpers.GetDefaultMemberArgument(argv) IsNot Nothing Then
                ' An argument wrapped in a default-member accessor is unwrapped when its index is
                ' listed in the translate attribute or the parameter is scalar. addedConversion
                ' then triggers the post-processing regex further down.
                If Array.IndexOf(suppressDefaultMemberConversion, CStr(index)) >= 0 OrElse (paramSymb IsNot Nothing AndAlso paramSymb.IsScalar(True)) Then
                    argv = TranslateHelpers.UnwrapGetDefaultMember(argv)
                    addedConversion = True
                End If
            End If
            If mainArg.Symbol.IsArray() Then
                Dim shiftIndexesPragma = mainArg.Symbol.SearchPragma("shiftindexes")
                If shiftIndexesPragma IsNot Nothing AndAlso shiftIndexesPragma.Arguments.Length > index + 1 AndAlso Not IsAnyOf(shiftIndexesPragma.Arguments(index + 1), "", "0") Then
                    Dim increment As String = shiftIndexesPragma.Arguments(index + 1)
                    ' Numeric constants are folded: argv "5" with increment "1" becomes "4". A
                    ' non-constant expression matching the pattern, such as "i", becomes "i - 1".
                    If IsNumeric(argv) AndAlso IsNumeric(increment) Then
                        argv = (CInt(argv) - CInt(increment)).ToString()
                    ElseIf IsNumeric(argv) OrElse Regex.IsMatch(argv, shiftIndexesPragma.Arguments(0), RegexOptions.IgnoreCase) Then
                        argv &= " - " & increment
                    End If
                End If
            End If
            'coerce type of argument
            If argv.Length Then
                ' Coercion runs only for real parameters, from the argument's converted type
                ' (argvt) to the parameter's C# type. Enum names are adjusted first, and
                ' parameters marked SuppressTypeConversion keep the converted value unchanged.
                If paramSymb IsNot Nothing AndAlso paramSymb.Kind = SymbolKind.Parameter Then
                    argv = ConvertAssignmentValueCS(argv, arg.Kind, arg, paramSymb, Nothing, argvt, False)
                    If Not paramSymb.SuppressTypeConversion Then
                        Dim expTypeName As String = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(paramSymb.TypeName, ProjectItem)
                        expTypeName = paramSymb.GetTypeNameCS(Project, expTypeName, Nothing)
                        expTypeName = TranslateHelpersCS.FixEnumNameInLibrary(expTypeName)
                        argv = CoerceExpressionCS(argv, TranslateHelpersCS.ConvertCSharpTypenameToVBNET(argvt, False), TranslateHelpersCS.ConvertCSharpTypenameToVBNET(expTypeName, False))
                    End If
                ElseIf stringIndexSymb IsNot Nothing Then
                    ' An array index is coerced to the Long type of the synthetic index symbol.
                    argv = ConvertAssignmentValueCS(argv, arg.Kind, arg, stringIndexSymb, Nothing, argvt, False)
                    argv = CoerceExpressionCS(argv, TranslateHelpersCS.ConvertCSharpTypenameToVBNET(argvt, False), TranslateHelpers.ConvertTypeNameToVBNetTypeName(stringIndexSymb.TypeName))
                End If
            End If

            'get missing value default, if needed (this needs to be done even for unsupplied trailing default args)
            Dim defaultValue As Object = Nothing
            ' Defaults are looked up by position, so they line up with parameters only for
            ' positional and padded operands.
            If defaultValues IsNot Nothing AndAlso index < defaultValues.Length Then
                defaultValue = defaultValues(index)
                If defaultValue Is Nothing Then
                    ' A Nothing default is written as the C# literal "null".
                    defaultValue = "null"
                ElseIf TypeOf defaultValue Is String Then '# special case: initialization for a Strings
                    ' String defaults become C# string literals with backslashes and quotes
                    ' escaped, so a"b becomes "a\"b". For a Date parameter, the literal is then
                    ' passed through the helper's DateConst.
                    defaultValue = OutputCode.FormatCode("""§0""", defaultValue.ToString.Replace("\", "\\").Replace("""", "\"""))
                    If paramSymb.TypeName = "Date" Then defaultValue = OutputCode.FormatCode("§h.DateConst(§0)", defaultValue.ToString)
                End If
            End If

            If arg.Symbol IsNot VBSymbol.MissingValueSymbol Then

                If addedConversion Then
                    ' Only an argument that is exactly a single helper conversion call on a simple
                    ' identifier, such as a CInt(x) call on the helpers class, is rewritten by the
                    ' post-processor.
                    argv = System.Text.RegularExpressions.Regex.Replace(argv, "^" & TranslateHelpers.VB6HelpersClassName & "\.(?<fn>CBool|CByte|CShort|CInt|CSng|CDbl|CDec|CStr|CDate)\((?<arg>\w+)\)$", AddressOf TranslateHelpersCS.PostProcessGetDefaultMemberCS)
                End If
            ElseIf adjustedForMissing AndAlso Not defaultValue Is Nothing Then
                ' After an overload switch, a missing argument takes the original VB6 default,
                ' such as "null" or a quoted string.
                argv = defaultValue.ToString

            Else 'adjust: use the default value for optional parameters  
                If paramSymb IsNot Nothing AndAlso (Not isParamArrayArg OrElse methodSymb.IsLateBoundMethod()) Then
                    ' The default is read from the generated parameter declaration text. For
                    ' external methods with a known default, any existing "= ..." part is replaced
                    ' by that default first.
                    Dim pstr As String = Me.CodeGenerator.ConvertSymbolCS(paramSymb, "", True)
                    If methodSymb.IsExternal AndAlso defaultValue IsNot Nothing Then
                        Dim eq = pstr.IndexOf("="c)
                        If eq > 0 Then pstr = pstr.Substring(0, eq).Trim()
                        pstr = pstr & " = " & defaultValue.ToString
                    End If
                    Dim posEq As Integer = pstr.IndexOf("="c)
                    If posEq < 0 AndAlso VB6SpecialMethods.ConditionalBreak(0) Then
                        Stop
                    End If

                    ' The text after "=" becomes the argument. If there is no "=", posEq is -1 and
                    ' Substring(0) returns the whole declaration.
                    argv = pstr.Substring(posEq + 1).Trim()

                    'for min/max values we need to use the C# constant names
                    Select Case argv
                        ' Literal range limits are swapped for their C# constant names, e.g.
                        ' "-2147483648" becomes "int.MinValue".
                        Case Integer.MinValue.ToString
                            argv = "int.MinValue"
                        Case Integer.MaxValue.ToString
                            argv = "int.MaxValue"
                        Case Single.MinValue.ToString, Single.MinValue.ToString & "F"
                            argv = "float.MinValue"
                        Case Single.MaxValue.ToString, Single.MaxValue.ToString & "F"
                            argv = "float.MaxValue"
                        Case Double.MinValue.ToString
                            argv = "double.MinValue"
                        Case Double.MaxValue.ToString
                            argv = "double.MaxValue"
                        Case TranslateHelpers.VB6HelpersClassName & ".Missing"
                            ' The helpers' Missing marker is kept only for Object and Variant
                            ' parameters; typed parameters get their type's default value instead.
                            If Not IsAnyOf(paramSymb.TypeName, "Object", "Variant") Then
                                argv = paramSymb.GetDefaultValueCS(pstr, False, Nothing)
                            End If
                    End Select
                Else
                    ' A missing value with no parameter symbol, or a ParamArray slot of a
                    ' non-late-bound method, is passed as the helpers' Missing marker.
                    argv = OutputCode.FormatCode("§h.Missing")
                End If
            End If

            'check whether the parameter is passed by reference
            Dim outByVal As Boolean = False
            ' This is a per-argument copy of the method-wide out option; it decides below between
            ' "out " and "ref ".
            Dim optUseOutParams = useOutParams
            If paramSymb IsNot Nothing Then
                outByVal = Not paramSymb.RendersAsByVal(False, optUseOutParams)
            End If

            If outByVal Then

                'evaluate what needs to be done
                Dim updArg As VBArgument = Nothing
                ' The symbol returned is the one the call writes back to, e.g. the member at the
                ' end of a dotted chain.
                Dim updSmb As VBSymbol = arg.GetRightmostOperand(updArg).Symbol
                Dim transferUnwrapped As Boolean = False
                Dim hasFixedLengthString As Boolean = (updSmb.FixedStringSize.Length > 0)
                Dim passMethod As String = IIf(optUseOutParams, "out ", "ref ")

                Dim passAsObject As Boolean = False 'lateboundSymbols need to be cast
                Dim isEnumMismatch As Boolean = False
                Dim isTypeItem As Boolean = False
                Dim requiresPropertyHandling As Boolean = False
                If updSmb.Kind = SymbolKind.ClassVar AndAlso ((updSmb.IsAutoInstancing AndAlso updSmb.GetBooleanPragma("autonew", False)) OrElse updSmb.GetBooleanPragma("autoproperty", False)) Then
                    requiresPropertyHandling = True
                ElseIf updSmb.IsArray AndAlso updSmb.TestModifiers(SymbolModifiers.UseVB6Array) AndAlso arg.Operands.Count > 0 Then
                    requiresPropertyHandling = True
                End If

                ' An expression that cannot be a C# ref or out target is either passed by value,
                ' when the method has ByVal overloads, or copied into a temporary.
                If Not CanBePassedByReferenceCS(argv, arg) Then
                    If methodSymb.MustGenerateOverloadsForByval Then
                        passMethod = ""
                    Else
                        transferUnwrapped = True
                    End If

                    'check for number vs. enum mismatch
                    If (arg.Symbol.TypeName = "Long" OrElse arg.Symbol.NetType Is GetType(Integer)) AndAlso (IsEnumTypeNameCS(paramSymb.TypeName) OrElse (paramSymb.NetType IsNot Nothing AndAlso paramSymb.NetType.IsEnum)) Then
                        isEnumMismatch = True
                    ElseIf (IsEnumTypeNameCS(arg.Symbol.TypeName) OrElse (arg.Symbol.NetType IsNot Nothing AndAlso arg.Symbol.NetType.IsEnum)) AndAlso (paramSymb.TypeName = "Long" OrElse paramSymb.NetType Is GetType(Integer)) Then
                        isEnumMismatch = True
                    ElseIf arg.Symbol.Name = "." AndAlso arg.Operands(1).Symbol.Kind = SymbolKind.TypeItem Then
                        isTypeItem = True
                    End If
                ElseIf arg.Symbol.Name = "." Then
                    Dim instSymb = arg.Operands(0).Symbol
                    ' Members of objects, forms and controls are routed through a temporary unless
                    ' the parent is a user-defined Type.
                    If updSmb.ParentSymbol Is Nothing OrElse updSmb.ParentSymbol.Kind <> SymbolKind.Type Then
                        If updSmb.IsKindOf(SymbolKind.ClassVar, SymbolKind.Component, SymbolKind.Form, SymbolKind.UserControl, SymbolKind.UserDocument, SymbolKind.PropertyPage) Then
                            transferUnwrapped = True
                        End If
                    End If
                ElseIf arg.Symbol.IsVariableComponentOrParameter(False) AndAlso Not arg.Symbol.IsVariant Then
                    If IsAnyOf(paramSymb.TypeName, "Variant", "Object", "Control", "Form", "MDIForm") Then
                        'scenario 1 - parameter is ByRef or ByVal as interface (eg. control, form, variant) but argument is an app-specific object
                        passAsObject = True
                    End If
                End If

                ' The temporary is numbered per project item. If the count goes from 2 to 3, the
                ' declaration "T _tempVar3 = expr; " is emitted, or just "T _tempVar3; " for out
                ' parameters, and the argument becomes "_tempVar3".
                If transferUnwrapped OrElse passAsObject OrElse isEnumMismatch OrElse hasFixedLengthString OrElse requiresPropertyHandling OrElse isTypeItem Then

                    'always preserve argument in temp var
                    ProjectItem.TemporaryVariableCount += 1
                    Dim tempName As String = OutputCode.FormatCode("_tempVar§0", ProjectItem.TemporaryVariableCount)

                    'add code to the preassignment section that moves the lvalue to the temp var
                    Dim decl As String = IIf(optUseOutParams, "§0 §1; ", "§0 §1 = §2; ")
                    Dim declType As String = "object"
                    If paramSymb IsNot Nothing Then declType = Me.CodeGenerator.ConvertSymbolTypeCS(paramSymb, False, False, False, True)
                    ' An object-typed parameter of an external method gets a dynamic temporary
                    ' instead.
                    If declType = "object" AndAlso paramSymb.IsExternal Then declType = "dynamic"
                    Dim declcode As String = OutputCode.FormatCode(decl, declType, tempName, argv)
                    ProjectItem.TemporaryVariablePreAssignments &= declcode

                    Dim optAssn As String = argv
                    argv = tempName

                    If passAsObject Then 'convert unwrapped value to a specific class type
                        'convert wrapped value to the most specific type
                        If arg.IsArray(Nothing) Then argvt &= OutputCode.FormatCode("[§0]", New String(","c, Math.Max(arg.Symbol.ArrayRank, 1) - 1))
                        If Not IsAnyOf(argvt, "object", "", "IUnknown") Then 'only a specific class Type
                            ' For Form and MDIForm parameters, the write-back converts to the
                            ' variable's declared type rather than the argument's converted type.
                            If IsAnyOf(paramSymb.TypeName, "Form", "MDIForm") Then argvt = updSmb.GetTypeNameCS(Project, "", Nothing)
                            Dim convCode As String = TranslateHelpersCS.GenerateConvertMethod(tempName, argvt)
                            ProjectItem.TemporaryVariablePostAssignments &= OutputCode.FormatCode("§0 = §1; ", optAssn, convCode)
                        End If
                    ElseIf isEnumMismatch Then
                        ' The write-back casts to int when the argument is the number, or
                        ' otherwise to the argument's enum type, e.g. "x = (int)_tempVar3; ".
                        Dim castType As String = IIf(arg.Symbol.TypeName = "Long" OrElse arg.Symbol.NetType Is GetType(Integer), "int", argvt)
                        ProjectItem.TemporaryVariablePostAssignments &= OutputCode.FormatCode("§0 = (§1)§2; ", arg.Symbol.Name, castType, tempName)
                    ElseIf hasFixedLengthString OrElse requiresPropertyHandling OrElse isTypeItem Then
                        'used for byref fixed string or properties with args
                        ProjectItem.TemporaryVariablePostAssignments &= OutputCode.FormatCode("§0 = §1; ", optAssn, tempName)
                    End If
                End If
                ' This prefixes "ref " or "out ", or nothing when a ByVal overload exists, whether
                ' the argument is an lvalue or a temporary.
                argv = passMethod & argv
            End If

            If paramName.Length > 0 Then
                ' The C# named-argument form "name: value" is used.
                argv = OutputCode.FormatCode("§0: §1", paramName, argv)
            End If

            ' No comma is added after an opening index bracket or before a "][" separator.
            If index > 0 AndAlso Not result.EndsWith("[") AndAlso Not argv.StartsWith("]") Then
                result &= ", "
            End If

            'append code
            result &= argv
        Next

        ' Under Option Compare Text, the listed VBA string functions must get a text comparison.
        ' Missing parameters up to the next-to-last one are filled from their declared defaults,
        ' and CompareMethod.Text is appended as the last argument.
        If CodeGenerator.OptionCompareText AndAlso methodSymb.Kind = SymbolKind.Function AndAlso methodSymb.TestModifiers(SymbolModifiers.External) Then
            If IsAnyOf(methodSymb.Name, "_InStr_1", "_InStr_2", "InstrRev", "Replace", "Split", "StrComp") AndAlso methodSymb.ParentSymbol.FullName.StartsWith("VBA.") Then
                Dim suppliedArgs As Integer = mainArg.Operands.Count
                ' For example, with four parameters and two supplied arguments, the third
                ' parameter's default is appended and then CompareMethod.Text.
                If suppliedArgs < methodSymb.ParametersCount Then
                    For iParam As Integer = suppliedArgs To methodSymb.ParametersCount - 2
                        Dim pp = methodSymb.Parameters(iParam)
                        Dim code = Me.CodeGenerator.ConvertSymbolCS(pp, "", True)
                        Dim eq = code.IndexOf("="c)
                        result &= ", " & code.Substring(eq + 1).Trim()
                    Next
                    result &= ", CompareMethod.Text"
                End If
            End If
        End If

        ' Bracket wrapping is used for indexing arrays, dynamic variables and default members. Any
        ' other call that has arguments or a parent symbol is wrapped in parentheses, and
        ' otherwise the text is returned as it is.
        If result.Length > 0 AndAlso methodSymb.IsArray AndAlso (Not methodSymb.IsMethodOrProperty OrElse methodSymb.IsDefaultProperty()) Then
            'special case: called from wrapper to access a variant array that is not stored as object but as .net array
            result = "[" & result & "]"
        ElseIf result.Length > 0 AndAlso methodSymb.IsVariableOrParameter(True) AndAlso methodSymb.UsesDynamic(False) Then
            'special case: called from wrapper to access a COM variable or parameter for late-binding op
            result = "[" & result & "]"
        ElseIf methodSymb.IsDefaultMember(True) Then
            'special case: call to a default member
            result = "[" & result & "]"
        ElseIf result.Length > 0 OrElse methodSymb.ParentSymbol IsNot Nothing Then 'call to function or function pointer or method pointer
            ' An empty argument list still gets parentheses here, so a call to a member of a
            ' parent symbol is emitted as "()".
            result = EmbedInParenthesis(result)
        End If

        Return result
    End Function

End Class
