' Turns parsed VB symbols into C# source text: parameter, field, property and constant
' declarations with marshaling attributes and initializers, plus extra method overloads that stand
' in for optional and ByVal parameters. GenerateOverloadsCS calls ConvertSymbolCS once per
' parameter with testingOptionalValues set. It then trims default values or ref/out prefixes from
' those declarations to build each overload's signature and a call that forwards to the full
' method. ConvertSymbolCS may rewrite a field into a property plus a private backing field,
' changing the symbol's modifiers as it goes. It hands array creation to
' GenerateCreateArrayCallCS. Generated text uses § placeholders that FormatCode and AppendCode
' fill, with §0, §1 and so on standing for the supplied arguments.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

    ''' <summary>
    ''' Generate CS method overloads
    ''' </summary>
    Private Function GenerateOverloadsCS(ByVal methodSymb As VBSymbol, ByVal memberDeclaration As String) As String
        Dim includeUnmanagedCode As Boolean
        ' Both flags come from the method symbol; when neither is set, no overloads are produced
        ' and an empty string is returned.
        Dim showPublicDefault As Boolean = methodSymb.MustGenerateOverloadsForOptional
        Dim showByValDefault As Boolean = methodSymb.MustGenerateOverloadsForByval

        '############ Test if optional parameters or byval declarations must be overloaded ##################################################
        If Not showPublicDefault AndAlso Not showByValDefault Then Return ""

        'add overloads containing only mandatory parameters
        Dim code As New StringBuilder()
        Dim x As Integer
        ' parmCount is the last parameter index, not the count; for a method without parameters it
        ' is -1, so argVarNames is empty and the parameter loops run zero times.
        Dim parmCount As Integer = methodSymb.ParametersCount - 1
        Dim mandatoryCount As Integer = methodSymb(ProjectItem, False, False)
        Dim argVarNames(parmCount) As String
        Dim byvalReduce As Boolean
        Dim outValue As Boolean
        Dim s1 As String
        Dim parmCount2, parmCount3 As Integer

        ' Only methods or properties reachable from outside their class get the GeneratedOverload
        ' annotation on each overload.
        includeUnmanagedCode = methodSymb.IsMethodOrProperty AndAlso methodSymb.CanBeAccessedFromOutside

        For x = 0 To parmCount
            Dim symb As VBSymbol = methodSymb.Parameters(x)
            ' Each parameter's full C# declaration is computed once, possibly with a leading "ref
            ' " or "out " and a trailing " = default"; each overload below trims its own copies of
            ' these strings.
            argVarNames(x) = ConvertSymbolCS(symb, "", True)
        Next

        '############ Get list of all possible combinations for optional parameters ##########################################################
        Dim OverloadTypes As List(Of ArgumentType()) = Nothing
        ' The pattern list is shared through the solution per method, so entries already stored
        ' for it are reused, and the patterns inserted below stay in that list for later calls.
        If Not Solution.MethodOverloads.TryGetValue(methodSymb, OverloadTypes) Then
            OverloadTypes = New List(Of ArgumentType())
            Solution.MethodOverloads.Add(methodSymb, OverloadTypes)
        End If

        Dim gen As New List(Of String)()
        Dim index As Integer
        Dim check As ArgumentType()
        Dim x2 As Integer

        '############### In OverloadTypes, add all possible combinations of method calls to match all optional parameters ################
        index = 0

        If showPublicDefault Then
            ' x2 is the first parameter index for optional overloads, as returned by the symbol's
            ' default member; for each x from there to the second-to-last parameter, one pattern
            ' is inserted whose first x+1 slots are Variable, e.g. four parameters with x2 = 1
            ' give patterns covering slots 0–1 and 0–2.
            x2 = methodSymb(ProjectItem, True, False)
            For x = x2 To parmCount - 1
                check = New ArgumentType(parmCount) {}
                For x2 = 0 To x
                    check(x2) = ArgumentType.Variable
                Next
                ' Inserting at increasing positions keeps the new patterns at the front in
                ' ascending order, and index ends equal to their count.
                OverloadTypes.Insert(index, check)
                index += 1
            Next
        End If

        For Each parms As ArgumentType() In OverloadTypes
        '################ For each possible method call combination, add the method overload call ##########################################
            index -= 1
            If index < 0 Then
                ' Without ByVal overloads the remaining stored patterns are not needed, so the
                ' code gathered so far is returned early.
                If Not showByValDefault Then
                    GenerateOverloadsCS = code.ToString
                    Return GenerateOverloadsCS
                End If
                byvalReduce = False
                ' A stored pattern yields an overload only if some slot marked ByValNonObject
                ' belongs to a parameter declared with ref or out.
                For x2 = 0 To parms.Length - 1
                    If parms(x2) = ArgumentType.ByValNonObject Then
                        If TranslateHelpersCS.StartsWithRefOrOut(argVarNames(x2)) Then
                            byvalReduce = True
                            Exit For
                        End If
                    End If
                Next
                If Not byvalReduce Then Continue For
            End If
            ' methCode starts as the declaration up to and including the first parenthesis, e.g.
            ' "public int Foo(" from "public int Foo(int a)"; kept parameters are appended below.
            x = memberDeclaration.IndexOf("("c)
            'We assume here that code begins with the declaration followed by the first bracket
            Dim methCode As String = memberDeclaration.Substring(0, x + 1)
            Dim callCode As String = ""
            ' Functions return the full method's result; Subs only call it.
            If methodSymb.Kind <> SymbolKind.Sub Then callCode = "return "
            callCode &= methodSymb.NetName & "("
            Dim assign As String = ""
            Dim lastMandatory As Integer = methodSymb(ProjectItem, True, True)
            For x = 0 To parmCount
                Dim nArg As String = argVarNames(x)
                ' Declarations beginning with "ref " or "out " carry a four-character prefix,
                ' which Substring(4) removes to leave "type name".
                outValue = TranslateHelpersCS.StartsWithRefOrOut(nArg)
                s1 = nArg
                ' A ByValNonObject slot makes the overload take the argument by value: the prefix
                ' is dropped from the signature, while the forwarding call still passes it with
                ' ref or out.
                If parms(x) = ArgumentType.ByValNonObject Then
                    If outValue Then
                        s1 = s1.Substring(4)
                    End If
                End If
                Dim paramName As String = methodSymb.Parameters(x).NetName

                'Cut off default value in methCode
                If x <= lastMandatory OrElse showPublicDefault Then
                    ' Removes the " = value" tail: for "int count = 5" the "=" is at 10, and
                    ' Substring(0, 9) trimmed gives "int count".
                    parmCount2 = s1.IndexOf("="c)
                    If parmCount2 > 0 Then
                        s1 = s1.Substring(0, parmCount2 - 1).Trim
                    End If
                End If
                ' A parameter is left out of the overload signature only when it and every later
                ' slot in the pattern are Variable.
                Dim outValueInitialized As Boolean = showPublicDefault AndAlso parms(x) = ArgumentType.Variable
                Dim outValueEliminate As Boolean = outValueInitialized
                If outValueInitialized Then
                    For x2 = x + 1 To parmCount
                        If parms(x2) <> ArgumentType.Variable Then
                            outValueEliminate = False
                            Exit For
                        End If
                    Next
                End If
                If outValueEliminate Then
                    If outValue Then
                        ' A left-out ref/out parameter becomes a local declaration of the same
                        ' type and name in the overload body, so the forwarding call can still
                        ' pass it by reference.
                        assign &= "§t§0;§n".FormatCode(nArg.Substring(4))
                    Else
                        ' For a left-out by-value parameter, the text after "=" in its declaration
                        ' is passed in the call in place of its name; with no "=", the name itself
                        ' is passed.
                        parmCount3 = nArg.IndexOf("="c)
                        If parmCount3 > 0 Then
                            'the default value is passed in place of the parameter
                            paramName = nArg.Substring(parmCount3 + 1).Trim
                        End If
                    End If
                Else
                    ' Kept parameters go into the signature, with a comma before all but the
                    ' first.
                    If Not methCode.EndsWith("(") Then methCode &= ", "
                    methCode &= s1
                End If
                If Not callCode.EndsWith("(") Then callCode &= ", "
                If outValue Then
                    ' Reference arguments reuse the first four characters of their declaration,
                    ' "ref " or "out ", as the call-site modifier.
                    callCode &= nArg.Substring(0, 4)
                End If
                callCode &= paramName
            Next
            methCode &= ")"
            ' Different patterns can reduce to the same signature, and C# rejects two identical
            ' overloads, so gen records emitted signatures and duplicates are skipped.
            If gen.Contains(methCode) Then Continue For
            gen.Add(methCode)
            ' Each overload is emitted as a remark, the optional annotation, the signature, and
            ' then a body holding the local declarations followed by the forwarding call.
            code.AppendCode(VBWarning.GetRemarkText(Nothing, VB6WarningID.TossPython, 0))
            If includeUnmanagedCode Then code.AppendCode("[VB6Annotation(GeneratedOverload=true)]§n")
            code.AppendCode("§0§n{§n", methCode)
            code.AppendCode("§0§t§1);§n}§n§n", assign, callCode)
        Next
        GenerateOverloadsCS = code.ToString
    End Function

    ''' <summary>
    ''' Convert the symbol into a C# parameter, field, property or constant declaration:
    ''' convert type, name, attributes and initialization
    ''' </summary>
    ''' <param name="prefixText">Will be added directly before generated code to allow multiple declarations on a single line starting with the same word.</param>
    Public Overridable Function ConvertSymbolCS(ByVal symbol As VBSymbol, ByVal prefixText As String, Optional testingOptionalValues As Boolean = False) As String

        Dim result As New StringBuilder
        Dim boundsCode As String
        Dim commasCode As String
        Dim outParameter As Boolean
        Dim rendersAsOptionalParameter As Boolean
        Dim netName As String
        Dim typeName As String
        Dim defaultValue As String
        Dim mustGenerateOverloadsForOptional As Boolean
        Dim threadStaticFieldWarning As Boolean
        Dim methSuffix As String

        netName = symbol.GetNetName(Nothing)
        ' Reserved C# words and names that clash with type names are renamed first, so every text
        ' produced below uses the renamed identifier.
        netName = TranslateHelpersCS.RenameIfTypeNameCS(TranslateHelpersCS.RenameIfReservedCS(netName, False), False)

        ' This changes the symbol itself, so a Declare Sub's type converts to void here and in
        ' later conversions.
        If symbol.Kind = SymbolKind.Sub AndAlso symbol.IsDeclare Then symbol.TypeSymbol = VBSymbol.VoidSymbol

        Dim symb As VBSymbol = symbol.EvalTypeSymbol(ProjectItem)
        typeName = ConvertSymbolTypeCS(symbol, False, False, False, True)
        threadStaticFieldWarning = ProjectItem.Kind = ProjectItemKind.Module AndAlso symbol.GetBooleanPragma("threadsafe", False)

        If threadStaticFieldWarning AndAlso symbol.Kind = SymbolKind.LocalVar AndAlso symbol.TestModifiers(SymbolModifiers.Static) Then
            AppendWarning(VB6WarningID.NoAbstractStaticMembers)
        End If

        ' The warning is raised unless the converted type name ends with an underscore and digits,
        ' optionally followed by ")", e.g. "FixedString_10".
        If symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) AndAlso Not Regex.IsMatch(typeName, "_\d+\)?$") Then
            AppendWarning(VB6WarningID.TossFixedString, symbol.Name)
        End If

        If symbol.Kind = SymbolKind.ClassVar OrElse symbol.Kind = SymbolKind.TypeItem Then
            If Not ProjectItem.Symbol.TestModifiers(SymbolModifiers.MissingAs) Then
                If Not symbol.IsArray AndAlso symbol.IsAutoInstancing Then
                    'As New semantic must be preserved
                    If symbol.GetBooleanPragma("autonew", False) OrElse threadStaticFieldWarning Then
                        Dim outerField As String = "_InnerField"
                        Dim netName2 As String = symb.NetNameWithClassSuffix(typeName)
                        result.AppendCode("§0§2 §1§n{§n§tget§n§t{§n§t§t// Preserve As New semantics§n§t§tif (§1§3 == null)§n§t§t§1§3 = new §4();§n§t§treturn §1§3;§n§t}§n§tset§n§t{§n§t§t§1§3 = value;§n§t}§n}§n§n",
                        prefixText, netName, typeName, outerField, netName2)
                        netName &= outerField
                        prefixText = "private " & Functions.IIF(prefixText.Contains("static "), "static ", "")
                        ' Clearing AsNew and UseAutoNew on the symbol itself affects every later
                        ' use of this symbol.
                        symbol.ClearModifiers(SymbolModifiers.AsNew)
                        symbol.ClearModifiers(SymbolModifiers.UseAutoNew)
                    End If
                End If

                If prefixText.StartsWith("public") Then
                    If symbol.GetBooleanPragma("autoproperty", False) OrElse ProjectItem.MustPreserveCompatibility AndAlso symbol.Kind <> SymbolKind.TypeItem Then
                        'Wrap the public field in a property backed by a private field
                        Dim netName2 As String = "_InnerField"

                        ' defaultValue is borrowed here for the array suffix: "" for scalars, "[]"
                        ' for rank 1, "[,]" for rank 2, and so on.
                        defaultValue = Functions.IIF(symbol.IsArray, "[]", "")
                        If symbol.ArrayRank > 1 Then
                            defaultValue = "[§0]".FormatCode(New String(","c, symbol.ArrayRank - 1))
                        End If

                        methSuffix = ""
                        ' Members of a module are rendered static, both as the property and as its
                        ' backing field.
                        If symbol.ParentSymbol.Kind = SymbolKind.Module Then methSuffix = "static "

                        result.AppendCode("public §2§1 §0§n{§n§tget§n§t{§n", netName, typeName & defaultValue, methSuffix)

                        ' The getter also lazily creates auto-instanced objects, as in the wrapper
                        ' branch above.
                        If Not symbol.IsArray AndAlso symbol.IsAutoInstancing Then
                            result.AppendCode("§t§t// Preserve As New semantics§n§t§tif (§0§1 == null)§n§t§t§t§0§1 = new §2();§n", netName, netName2, typeName)
                            symbol.ClearModifiers(SymbolModifiers.AsNew)
                            symbol.ClearModifiers(SymbolModifiers.UseAutoNew)
                        End If

                        result.AppendCode("§t§treturn §0§2;§n§t}§n§tset§n§t{§n§t§t§0§2 = value;§n§t}§n}§n§n",
                            netName, typeName & defaultValue, netName2)

                        If ProjectItem.MustPreserveCompatibility Then
                            result.AppendCode("// Field has been wrapped in a property to make it visible to COM clients.§n", netName)
                        End If

                        ' From here on the symbol is declared as the private backing field that
                        ' the property reads and writes.
                        netName &= netName2
                        prefixText = "private " & methSuffix
                    End If

                End If
            End If
        End If

        If symbol.Kind = SymbolKind.TypeItem Then
            If symbol.TypeName = "String" AndAlso Not symbol.IsArray Then
                If ProjectItem.MustPreserveCompatibility Then
                    ' String members are marshaled as BSTR only in compatibility mode, while
                    ' Boolean members always get VariantBool.
                    result.AppendCode(GenerateMarshalAsAttributeCS("BStr", Nothing, Nothing))
                End If
            ElseIf symbol.TypeName = "Boolean" AndAlso Not symbol.IsArray Then
                result.AppendCode(GenerateMarshalAsAttributeCS("VariantBool", Nothing, Nothing))
            ElseIf symbol.TestModifiers(SymbolModifiers.UseSystemString) Then
                'Render fixed-length field
                result.AppendCode(GenerateMarshalAsAttributeCS("ByValTStr", symbol.FixedStringSize, Nothing))
                'Append the underlying string field
                result.AppendCode("private string m_§0", symbol.NetName, "string")
                ' Fixed-length system strings return early: the attribute plus a private m_ field
                ' is the whole output, and all later steps are skipped.
                Return result.ToString
            ElseIf Not symbol.IsUnitializedArray AndAlso symbol.ArrayRank > 0 AndAlso Not symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then

                ' SizeConst for fixed UDT arrays is the product of the element counts per
                ' dimension, with indices holding lower and upper bounds alternately; bounds 1 To
                ' 10 and 0 To 4 give "10 * 5", and non-numeric bounds give expressions such as "(N
                ' + 1 - (1))".
                Dim sizeOfIndices As String = ""
                Dim sizeof As String = ""
                Dim indices As VBArgument() = symbol.ArrayIndices
                Dim X As Integer
                Dim bound1 As String
                Dim bound2 As String
                For X = 0 To indices.Length - 1 Step 2
                    bound1 = ConvertExpressionCS(indices(X), ArgumentKind.Required, Nothing, "")
                    bound2 = ConvertExpressionCS(indices(X + 1), ArgumentKind.Required, Nothing, "")
                    If IsNumeric(bound1) AndAlso IsNumeric(bound2) Then
                        sizeOfIndices &= "§0§1".FormatCode(sizeof, CInt(bound2) - CInt(bound1) + 1)
                    Else
                        sizeOfIndices &= "§0(§1 + 1 - (§2))".FormatCode(sizeof, bound2, bound1)
                    End If
                    sizeof = " * "
                Next
                result.AppendCode(GenerateMarshalAsAttributeCS("ByValArray", sizeOfIndices, symbol))

            End If
        End If

        If symbol.TestModifiers(SymbolModifiers.ByrefString) Then
            ' VBByRefStr is applied only to Declare parameters and to UDT members flagged as
            ' by-reference strings.
            If (symbol.Kind = SymbolKind.Parameter AndAlso symbol.ParentSymbol.IsDeclare) OrElse symbol.Kind = SymbolKind.TypeItem Then
                result.AppendCode("[§0MarshalAs(§0UnmanagedType.VBByRefStr)] ", SimplifyNamespace("System.Runtime.InteropServices"))
            End If
        End If

        If threadStaticFieldWarning AndAlso symbol.Kind = SymbolKind.ClassVar Then result.AppendCode("[ThreadStatic()]§n")

        outParameter = symbol.GetCSharpOption("UseOut")
        mustGenerateOverloadsForOptional = symbol.ParentSymbol.MustGenerateOverloadsForOptional
        rendersAsOptionalParameter = symbol.RenderAsOptionalParameter(testingOptionalValues)

        ' C# does not allow const DateTime, so date constants become static readonly fields.
        If typeName = "DateTime" AndAlso prefixText = "const " Then prefixText = "static readonly "
        If Not String.IsNullOrEmpty(prefixText) Then result.Append(prefixText)

        If symbol.TestModifiers(SymbolModifiers.WithEvents) AndAlso symbol.IsGdiFont(False) Then
            AppendWarning(VB6WarningID.CannotHookEventFromGenericType, symbol.Name)
        End If

        If symbol.Kind = SymbolKind.Parameter Then
            result.Append(GenerateCustomAttributes(symbol, True))
        End If

        ' Variants rendered as object get a _Param suffix and the object type unless the parent
        ' method uses optional overloads or this is the overload pass; a warning is raised when
        ' such a parameter is passed by reference.
        If Not mustGenerateOverloadsForOptional AndAlso Not testingOptionalValues AndAlso symbol.IsVB6VariantRenderedAsObject Then
            netName = TranslateHelpers.DropSquareBrackets(netName) & "_Param"
            typeName = "object"

            If Not symbol.RendersAsByVal(False, False) Then
                AppendWarning(VB6WarningID.TossVariant, symbol.NetName)
            End If

        End If

        If symbol.TestModifiers(SymbolModifiers.ParamArray) Then
            result.Append("params ")
        ElseIf symbol.Kind = SymbolKind.Parameter Then
            ' Parameters not rendered ByVal get "out " when the UseOut option is set and "ref "
            ' otherwise; GenerateOverloadsCS relies on this four-character prefix.
            If Not symbol.RendersAsByVal(False, outParameter) Then
                methSuffix = Functions.IIF(outParameter, "out ", "ref ")
                result.Append(methSuffix)
            End If
        End If

        Dim isNewAllowedFor As Boolean = False
        ' isNewAllowedFor marks a scalar auto-instancing variable, neither parameter nor UDT
        ' member, that gets a direct "= new" initializer instead of lazy creation or a VB6 array
        ' wrapper.
        If symbol.Kind <> SymbolKind.Parameter AndAlso symbol.Kind <> SymbolKind.TypeItem AndAlso
            symbol.IsAutoInstancing AndAlso Not symbol.IsArray AndAlso
            Not symbol.TestModifiers(SymbolModifiers.UseAutoNew) AndAlso Not symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then isNewAllowedFor = Not symbol.IsArray

        result.Append(typeName)

        boundsCode = ConvertIndicesCS(symbol, False, Nothing, False)
        ' commasCode keeps only the commas of the bounds, so "10, 5" yields "," and the declared
        ' type becomes e.g. "int[,]".
        commasCode = Regex.Replace(boundsCode, "[^,]", "")
        If symbol.IsArray AndAlso Not symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
            result.AppendCode("[§0]", commasCode)
        End If

        result.Append(" " & netName)

        ' The class-suffixed type name replaces typeName only after the declared type has been
        ' written, so it affects the initializer alone.
        If symb.TestModifiers(SymbolModifiers.UseClassSuffix) AndAlso symbol.Kind <> SymbolKind.Parameter Then
            If isNewAllowedFor OrElse symbol.TestModifiers(SymbolModifiers.UseAutoNew) OrElse symbol.IsArray Then
                typeName = symbol.TypeSymbol.NetNameWithClassSuffix(typeName)
            End If
        End If

        If symbol.IsArray AndAlso Not symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
            If symbol.Kind <> SymbolKind.TypeItem Then
                If Not symbol.IsArrayRequiringInitialization(ProjectItem, False) OrElse symbol.ArrayRank <= 0 Then
                    ' A "new T[...]" initializer is written only when the bounds contain more than
                    ' commas, so arrays declared without bounds get none here.
                    If boundsCode.Length > 0 AndAlso boundsCode <> commasCode Then
                        result.AppendCode(" = new §0[§1]", typeName, boundsCode)
                    End If
                End If
            End If
        ElseIf symbol.Kind <> SymbolKind.TypeItem AndAlso symbol.Kind <> SymbolKind.Parameter AndAlso symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
            If isNewAllowedFor Then result.AppendCode("[§0]", boundsCode)
        End If

        If symbol.Kind = SymbolKind.Const OrElse rendersAsOptionalParameter Then
            defaultValue = TranslateHelpers.DropTrailingChar(symbol.Value.ToString)
            Dim convValueSymb As VBSymbol
            If String.IsNullOrEmpty(defaultValue) Then

                defaultValue = symbol.GetDefaultValueCS(result.ToString, False, Converter)
                ' On the overload pass, an object parameter whose default would be null gets the
                ' helper's Missing value instead.
                If defaultValue = "null" AndAlso testingOptionalValues AndAlso typeName.IsAnyOf("object") Then
                    defaultValue = "§h.Missing".FormatCode()
                End If

            ElseIf defaultValue = "System.Reflection.Missing" Then
                defaultValue = "§h.Missing".FormatCode()
            ElseIf defaultValue = GetType(DispatchWrapper).FullName Then
                defaultValue = "null"
            ElseIf Not ParseHelpers.IsScalarVB6Type(symbol.TypeName) AndAlso symbol.TypeSymbol.Kind <> SymbolKind.Enum AndAlso Not testingOptionalValues Then
                defaultValue = "null"
            ElseIf symbol.TypeName = "Date" Then
                ' Optional dates default to null in the declaration; otherwise the value is
                ' treated as a VB date serial number, where 0 maps to the helper's EmptyDate and
                ' other numbers become a DateTime constructor call without fractions of a second.
                If symbol.IsOptionalParameter() AndAlso Not testingOptionalValues Then
                    defaultValue = "null"
                Else
                    Dim D As Double
                    If Not Double.TryParse(defaultValue, D) Then
                        defaultValue = ExpressionConverter.ConvertLiteralTextCS(defaultValue, typeName)
                    ElseIf CDbl(defaultValue) = 0 Then
                        'An empty date literal
                        defaultValue = "§h.EmptyDate"
                    Else
                        ' Create the date expression
                        Dim date6 As DateTime = VB6Support.DoubleToDate6(CDbl(defaultValue))
                        defaultValue = "new DateTime(§0, §1, §2, §3, §4, §5)".FormatCode(date6.Year, date6.Month, date6.Day, date6.Hour, date6.Minute, date6.Second)
                    End If
                End If
            ElseIf defaultValue.StartsWith("""") AndAlso defaultValue.EndsWith("""") Then
                defaultValue = VBArgument.ConvertConstantExpression(defaultValue, ProjectItem)
                ' Literals containing a backslash or a doubled quote get the @ prefix, making them
                ' C# verbatim strings where backslashes are literal and "" still means one quote,
                ' as in VB.
                If (defaultValue.Contains("\") OrElse defaultValue.Substring(1, defaultValue.Length - 2).Contains("""""")) AndAlso
                Not defaultValue.StartsWith("@") Then defaultValue = "@" & defaultValue
            ElseIf defaultValue.StartsWithAnyOf("&H", "&O") OrElse defaultValue.IsAnyOf("Nothing", "True", "False") Then
                defaultValue = ExpressionConverter.ConvertLiteralTextCS(defaultValue, typeName)
            Else
                If symbol.TypeName = "Single" Then
                    ' Single and Currency literals get the F and M suffixes so that C# types them
                    ' as float and decimal.
                    If Not defaultValue.EndsWith("F") AndAlso ParseHelpers.IsLiteralValue(defaultValue) Then defaultValue &= "F"
                ElseIf symbol.TypeName = "Currency" Then
                    If Not defaultValue.EndsWith("M") AndAlso ParseHelpers.IsLiteralValue(defaultValue) Then defaultValue &= "M"
                ElseIf Not ParseHelpers.IsLiteralValue(defaultValue) Then
                    defaultValue = VBArgument.ConvertConstantExpression(defaultValue, ProjectItem)
                    convValueSymb = ProjectItem.FindSymbol(defaultValue, Nothing, False, Nothing, "")
                    ' C# has no implicit enum-to-integer conversion, so an enum member used as a
                    ' byte, short or int default gets an explicit cast such as "(int)" in front.
                    If Not convValueSymb Is Nothing AndAlso convValueSymb.Kind = SymbolKind.EnumItem AndAlso typeName.IsAnyOf("byte", "short", "int") Then
                        defaultValue = "(§0)§1".FormatCode(typeName, defaultValue)
                    End If
                Else
                    If defaultValue.StartsWith("&") Then
                        ' Literals starting with & lose a trailing % or & type suffix.
                        defaultValue = defaultValue.DeleteSuffix("%", "&")
                    ElseIf defaultValue.IsAnyOf("Empty", "Null") Then
                        If testingOptionalValues Then
                            ' Empty and Null are qualified with the helper prefix only on the
                            ' overload pass.
                            defaultValue = "§h.§0".FormatCode(defaultValue)
                        End If
                    End If
                End If
            End If
            result.Append(" = ").Append(defaultValue)

        Else
            ' Parameters and UDT members get no initializer outside the default-value branch.
            If symbol.IsKindOf(SymbolKind.Parameter, SymbolKind.TypeItem) Then

            ElseIf isNewAllowedFor Then

                ' Auto-instanced GDI fonts are constructed with "Arial", 8; other types use the
                ' parameterless constructor.
                Dim params As String = Functions.IIF(symbol.IsGdiFont(False), """Arial"", 8", "")
                result.AppendCode(" = new §0(§1)", typeName, params)

            ElseIf symbol.IsArray AndAlso symbol.TestModifiers(SymbolModifiers.UseVB6Array) AndAlso boundsCode.Length > 0 AndAlso Not boundsCode.StartsWith(",") Then
                ' VB6 array wrappers are constructed from their bounds, unless the bounds text
                ' starts with a comma.
                result.AppendCode(" = new §0(§1)", typeName, ConvertConstantExpressionCS(boundsCode, False))

            ElseIf symbol.IsFixedString AndAlso Not symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) Then
                result.AppendCode(" = new §0(§1)", typeName, ConvertConstantExpressionCS(symbol.FixedStringSize, False))
            ElseIf symbol.IsUDTRequiringInitialization(ProjectItem, False) Then
                ' UDTs that need initialization are constructed with a true argument.
                result.AppendCode(" = new §0(true)", typeName)

            ElseIf boundsCode.Length > 0 AndAlso symbol.IsArrayRequiringInitialization(ProjectItem, False) Then
                ' Any other array that needs initialization gets a CreateArray helper call from
                ' GenerateCreateArrayCallCS.
                result.AppendCode(GenerateCreateArrayCallCS(symbol, False))
            End If

        End If
        Return result.ToString
    End Function

    ''' <summary>
    ''' Return the initialization code that creates the array for the symbol.
    ''' </summary>
    Public Function GenerateCreateArrayCallCS(ByVal symbol As VBSymbol, Optional ByVal assumeDifferentContainer As Boolean = False) As String
        Dim result As String
        Dim symbolType As String

        symbolType = Me.ConvertSymbolTypeCS(symbol, False, False, False, False)
        result = Nothing
        ' With zero or shifted lower bounds, only upper bounds are converted and a 0 lower bound
        ' is inserted before each: "10, 5" becomes "0, 10,0 , 5", i.e. the pairs 0–10 and 0–5.
        If symbol.TestModifiers(SymbolModifiers.UseZeroLBound) OrElse symbol.TestModifiers(SymbolModifiers.UseShiftedBounds) Then
            result = Me.ConvertIndicesCS(symbol, False, Nothing, assumeDifferentContainer)
            result = "0, " & result.Replace(",", ",0 ,") ' Add the default lower bounds
        Else
            ' Otherwise the converted indices already include their own lower bounds.
            result = ConvertIndicesCS(symbol, True, Nothing, assumeDifferentContainer)
        End If
        Return " = §h.CreateArray<§0>(§1)".FormatCode(symbolType, result)
    End Function

    Private Function ConvertLabelCS(ByVal labelName As String) As String
        ' C# labels must be identifiers and cannot start with a digit, so VB line numbers such as
        ' 100 become Line100; other labels pass through unchanged.
        If labelName.Length > 0 AndAlso Regex.IsMatch(labelName, "^\d+$") Then
            'Line numbers become labels
            Return "Line" & labelName
        Else
            Return labelName
        End If
    End Function


End Class
