Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

'==================================================================================================
' class CodeGenerator
'==================================================================================================

Partial Public Class CodeGenerator

    '==============================================================================================
    ' ConvertStatementCoreCS(statements, statIndex)
    '
    ' Purpose:
    '   - Carries out the core of the conversion of a statement 'statements(statIndex)'
    '     to C#.
    '==============================================================================================
    Private Sub ConvertStatementCoreCS(statements As List(Of VBStatement), ByRef statIndex As Integer)

        Dim stat As VBStatement = statements(statIndex)
        Dim keyword As String = stat.Keyword
        Dim codeText As String = stat.CodeText
        ' Colon-separated statements are joined by a space. Only the last statement of a line
        ' keeps the line break.
        Dim delimiter As String = IIf(stat.Delimiter = vbCrLf, stat.Delimiter, " ")
        Dim delimiter2 As String = ""
        Dim SingleLineStatement As Boolean = True
        ' The previous statement is on the same physical line when its delimiter is not a line
        ' break. For example, in "a = 1 : b = 2", b is not a single-line statement.
        If statIndex > 0 AndAlso statements(statIndex - 1).Delimiter <> vbCrLf Then SingleLineStatement = False
        ' The symbol at the top of ProjectItem's symbol stack. The cases below use it as the
        ' enclosing procedure, enum or type.
        Dim Symbol2 As VBSymbol = ProjectItem.PeekSymbol()

        ' Set the current statement (so that we can access the information
        ' from ConvertSymbol()):
        Converter.CurrentStatement = stat
        Dim Symbol As VBSymbol = Nothing

        ' If the statement has symbols attached, get the first one:
        If stat.HasSymbols = True Then Symbol = stat.Symbols(0)

        Dim txtCommand As String = Nothing

        '------------------------------------------------------------------------------------------
        ' Handle 'Property Get' when used to define an enumerated constant, which is only possible
        ' if the VB6 code was mal-formed but is accepted by the VB6 compiler.
        '------------------------------------------------------------------------------------------
        If keyword = "property get" AndAlso Symbol.TestModifiers(SymbolModifiers.Enumerator) Then

            ' Transform the malformed property to a proper function:
            Symbol.Kind = SymbolKind.Function
            ' The enumerator property is re-parented under the enclosing symbol and then handled
            ' as a function.
            Symbol.ParentSymbol = ProjectItem.PeekSymbol()
            keyword = "function"

        ElseIf keyword = "end property" AndAlso Symbol2.TestModifiers(SymbolModifiers.Enumerator) Then

            ' Transform to VB6 to "End Function" statement to avoid adding a "stop;" op-code
            codeText = "End Function"
            ' Changing the keyword makes the Select Case and the indentation below treat this
            ' statement as an End Function.
            keyword = "end function"
        End If

        '------------------------------------------------------------------------------------------
        ' Prefix the keyword by "private", "protected" or "public" if needed.
        '------------------------------------------------------------------------------------------
        Dim cmd As String = TranslateHelpersCS.ConvertKeywordCS(keyword) & " "

        '------------------------------------------------------------------------------------------
        ' Handle statement with/without arguments.
        '------------------------------------------------------------------------------------------
        Select Case keyword

            '--------------------------------------------------------------------------------------
            ' Process #pragma statements.
            '--------------------------------------------------------------------------------------
            Case "pragma§"

                ' Convert the pragma:
                txtCommand = ProcessPragma(stat.CodeText, Symbol2)

                If txtCommand = stat.CodeText AndAlso txtCommand.Contains("'") Then

                    Dim index As Integer = txtCommand.IndexOf("'")
                    txtCommand = txtCommand.Substring(0, index) & "//" & txtCommand.Substring(index + 1)
                End If

                ' Ignore the following statement if necessary:
                If IgnoreNextStatement Then Exit Sub

            '--------------------------------------------------------------------------------------
            ' Statements marked by a #pragma ignore produce no code.
            '--------------------------------------------------------------------------------------
            Case "excluded§"

            '--------------------------------------------------------------------------------------
            ' Convert statements marked with a #pragma remove by a warning if they are not
            ' consecutive.
            '--------------------------------------------------------------------------------------
            Case "ignored§"

                ' Only the first statement of a run of consecutive ignored statements gets the
                ' warning.
                If statIndex > 0 AndAlso statements(statIndex - 1).Keyword <> "ignored§" Then
                    AppendWarning(VB6WarningID.CodeIgnoredByMigrationAssistant)
                End If
                txtCommand = stat.CodeText

                '----------------------------------------------------------------------------------
                ' Comments
                '----------------------------------------------------------------------------------
            Case "remarked§"

                txtCommand = PrefixIgnoredCS(stat.CodeTextSingleLine, SingleLineStatement, False)

            Case ""

                txtCommand = stat.CodeText

            Case "rem"

                ' Un-escape a possibly multi-line string:
                txtCommand = Regex.Replace(stat.CodeText, "\s+_\s*\r\n(?<tabs>\s*)", vbCrLf & "${tabs}' ")
                txtCommand = OutputCode.UnescapeString(txtCommand)

                ' Uncomment the line if needed:
                If OutputMode = MigrationMode.Uncomment AndAlso txtCommand.StartsWith("'") Then
                    ' In uncomment mode, the leading quote is removed so that commented VB code is
                    ' emitted as live text.
                    txtCommand = txtCommand.Substring(1)
                Else
                    ' Convert the comment prefix:
                    txtCommand = Regex.Replace(txtCommand, "(?<=(^|\r\n)[ \t]*)('|Rem)", "/" & "/", RegexOptions.IgnoreCase)

                    If txtCommand.Contains("{") OrElse txtCommand.Contains("}") Then
                        ' A comment containing braces is started on a new line when the current
                        ' output does not already end with one.
                        If Not CodeBuilder.ToString.EndsWith(vbCrLf) Then
                            txtCommand = vbCrLf & txtCommand
                        End If
                    End If
                End If

            ' #const and implements produce no text: txtCommand stays Nothing, and Nothing is
            ' never emitted.
            Case "#const"

            Case "#if", "#elseif"

                ' Relies on the converted #elseif keyword not starting with "#if".
                txtCommand = IIf(cmd.StartsWith("#if"), "#if ", "#elif ")
                txtCommand &= TranslateCompilerExpressionCS(stat.ArgumentText, True)

            Case "#else"
                txtCommand = "#else"
            Case "#end if"
                txtCommand = "#endif"

            Case "implements"

            '--------------------------------------------------------------------------------------
            ' Process #label statements. (Assigning a label to a statement always results in a
            ' 'label§' statement.)
            '--------------------------------------------------------------------------------------
            Case "label§"

                Dim labelName As String = stat.GetLabelName()
                Dim ProcInfo As VBProcedure = ProjectItem.GetProcInfo(Symbol2)
                Dim labelData As LabelInfo = ProcInfo.GetLabelInfo(labelName)

                txtCommand = ConvertLabel(labelName) & ":"

                If labelData.MethodName.Length > 0 Then
                    ProcInfo.OpenLabel = labelData

                    ' From here on, code goes into the separate method's builder. The previous
                    ' builder is kept in SaveCodeBuilder, and the "return" case compares the two
                    ' to tell whether it is inside the moved label code.
                    SaveCodeBuilder = CodeBuilder
                    SetCodeBuilder(SeparateMethodCodeBuilder, 1)

                    txtCommand = OutputCode.FormatCode(
                        "private void §0(§1)§n{§n", labelData.MethodName, labelData.GetParametersText(Me))

                    If ProcInfo.HasOnErrorResumeNext Then
                        txtCommand &= PrefixIgnoredCS(
                            OutputCode.FormatCode("§n§tOn Error Resume Next"), True, False)
                    End If

                ElseIf (MethodUsesTryCatch OrElse ForceOnErrorGotoToTryCatch) Then

                    ' The procedure's On Error label becomes the catch block. The try opened by
                    ' the "on error" case is closed here, the return value is returned for
                    ' functions, and the exception is passed to SetError.
                    If EqualStrings(ProcInfo.OnErrorLabel, labelName) Then

                        txtCommand = GenerateSupportCodeForReturnCS()
                        If Symbol2.IsKindOf(SymbolKind.Function, SymbolKind.PropertyGet) Then txtCommand &= OutputCode.FormatCode("return §0;§n", ReturnVariableName)

                        txtCommand &= OutputCode.FormatCode("}§ncatch (Exception _ex)§n{§n§0§n§h.SetError(_ex);", PrefixIgnoredCS(stat.CodeText, SingleLineStatement, False))
                    End If
                End If

                ' A label always ends its line, even when statements follow it after a colon.
                delimiter = vbCrLf

            '--------------------------------------------------------------------------------------
            ' Process Enum statements.
            '--------------------------------------------------------------------------------------
            Case "enum"

                Dim Scope As String = Symbol.ScopeText
                ' A Private enum is emitted with Friend scope.
                If Symbol.Scope = SymbolScope.Private Then Scope = VBSymbol.GetScopeText(SymbolScope.Friend)

                txtCommand = GenerateCustomAttributesCS(Symbol, False) &
                             GenerateComCompatibilityAttributeCS(Symbol, False, False) &
                             GenerateVB6ObjectAttr(Symbol) &
                             OutputCode.FormatCode("§0§1enum §2§n", GenerateDescriptionText(Symbol.Name), Scope, Symbol.NetName)

                ProcessCodeBlockStartCS(Symbol, txtCommand, delimiter, Nothing)

                '--------------------------------------------------------------------------------------
                ' Process enumeration elements in an Enumeration
                '--------------------------------------------------------------------------------------
            Case "enumitem§"

                txtCommand &= GenerateCustomAttributesCS(Symbol, False) & TranslateHelpersCS.RenameEnumCS(Symbol.NetName)

                '----------------------------------------------------------------------------------
                ' If the EnumItemDefinition has an assignment
                ' (e.g. xxx = 5) then convert it.
                '----------------------------------------------------------------------------------
                If stat.Arguments.Count > 0 Then

                    Dim Index As Integer = stat.CodeText.IndexOf("=")

                    ' Get the assignment portion of the statement, which we will convert.
                    Dim Assignment As String = stat.CodeText.Substring(Index + 1).Trim()

                    ' Convert the Assignment:
                    Assignment = ConvertConstantExpressionCS(Assignment, False)

                    If IsQuoteDelimited(Assignment) Then
                        Assignment = TranslateHelpersCS.UnquoteCS(Assignment)
                    ElseIf IsAnyOf(Assignment, "True", "False") Then
                        ' VB6 True has the value -1, so boolean enum values become -1 and 0.
                        Assignment = IIf(EqualStrings(Assignment, "True"), "-1", "0")
                    End If

                    txtCommand &= " = " & ExpressionConverter.ConvertLiteralTextCS(Assignment, "int")
                End If

                '----------------------------------------------------------------------------------
                ' Add the ", " of this isn't the last enumeration in the enum type
                ' (e.g., no ", " is added after the last item):
                '----------------------------------------------------------------------------------
                If Symbol2.HasSymbols AndAlso Symbol2.Symbols(Symbol2.Symbols.Count - 1) IsNot Symbol Then

                    txtCommand &= OutputCode.FormatCode(", ")
                End If
            Case "end enum"

                ProcessCodeBlockEndCS(Symbol2, "")

                '--------------------------------------------------------------------------------------
                ' Process UDT declarations.
                '--------------------------------------------------------------------------------------
            Case "type"

                Dim Scope As String = Symbol.ScopeText
                ' A Public UDT becomes Friend unless the project is rendered as a DLL. A Private
                ' UDT is always Friend.
                If Symbol.Scope = SymbolScope.Public AndAlso Not Project.RenderAsDll Then
                    Scope = VBSymbol.GetScopeText(SymbolScope.Friend)
                ElseIf Symbol.Scope = SymbolScope.Private Then
                    Scope = VBSymbol.GetScopeText(SymbolScope.Friend)
                End If

                Dim typeText As String = ConvertSymbolTypeCS(Symbol, True, False, True, False)
                ' The first interface follows ":" and the others follow ",". For example: "struct
                ' T: IDisposable, ICloneable".
                Dim separator As String = ":"

                ' Generate "Type xxx As yyy, IVB6FileGetPut" statement:
                txtCommand = GenerateCustomAttributesCS(Symbol, False) &
                                 GenerateComCompatibilityAttributeCS(Symbol, False, False) &
                                 GenerateVB6ObjectAttr(Symbol) &
                                 OutputCode.FormatCode("§0§1struct §2", GenerateDescriptionText(Symbol.Name), Scope, typeText)

                If Symbol.IsDisposable() Then
                    txtCommand &= OutputCode.FormatCode("§0 IDisposable", separator)
                    separator = ","
                End If

                If Symbol.IsUDTRequiringCloning(ProjectItem) Then
                    txtCommand &= OutputCode.FormatCode("§0 ICloneable", separator)
                    separator = ","
                End If

                If Symbol.Kind = SymbolKind.Type AndAlso Symbol.TestModifiers(SymbolModifiers.RequiresGetPutSupport) Then
                    txtCommand &= OutputCode.FormatCode("§0 IVB6FileGetPut", separator)
                End If

                ProcessCodeBlockStartCS(Symbol, txtCommand, delimiter, Nothing)

            Case "typeitem§"

                ' Generate "PublicMember[()] As Type" statement:
                txtCommand = GenerateCustomAttributesCS(Symbol, False) & ConvertSymbolCS(Symbol, "public ", False) & "; "

            Case "end type"
                ' Add support code:
                EmitCode(GenerateUDTInitializationCS(Symbol2))
                ProcessCodeBlockEndCS(Symbol2, "")

                '--------------------------------------------------------------------------------------
                ' Process Declare statements.
                '--------------------------------------------------------------------------------------
            Case "declare sub", "declare function"

                txtCommand = GenerateDeclareCS(stat)
                delimiter = Nothing

            Case "const", "const§"

                txtCommand = ""
                For i As Integer = 0 To stat.Symbols.Count - 1

                    ' Get the symbol Name
                    Dim constSymbol As VBSymbol = stat.Symbols(i)

                    ' Handle "Static XXX As Const = 1" statements:
                    If keyword = "const§" Then
                        Dim ProcInfo As VBProcedure = ProjectItem.GetProcInfo(Symbol2)
                        If ProcInfo.IsLocalVariableGenerated(constSymbol, True) Then Continue For
                    End If

                    PrepareConstForConversion(constSymbol)

                    Dim CodeLine As String = OutputCode.FormatCode("§0§1; ", Symbol.ScopeText, ConvertSymbolCS(constSymbol, "const ", False))
                    ' Each constant gets its own line only when the statement ends a source line.
                    ' Otherwise the constants are joined by "; ".
                    If delimiter = vbCrLf Then CodeLine &= delimiter

                    Dim warningText As String = GetUnusedMemberWarning(constSymbol, CodeLine, False, MigrationMode.Off)
                    txtCommand &= warningText & CodeLine
                Next i
                delimiter = Nothing

            ' Static declarations produce no code at their position. GenerateStaticVariablesCS
            ' emits static variables together with the procedure declaration.
            Case "static"

            '--------------------------------------------------------------------------------------
            ' Process Dim statements for either variables or parameters.
            '--------------------------------------------------------------------------------------
            Case "public", "private", "dim"

                txtCommand = ""
                ' A static modifier is added only to module-level Public and Private declarations.
                Dim Modifier As String = IIf(Not keyword = "dim", GetStaticKeywordCS(), "")

                ' The loop reuses the Symbol variable, so after it Symbol refers to the last
                ' declared symbol rather than the first.
                For Each Symbol In stat.Symbols

                    ' Variables defined by 'Dim' are not processed if they are static:
                    If keyword = "dim" AndAlso Symbol2.TestModifiers(SymbolModifiers.Static) Then Continue For

                    ' Ignore local variables generated by #pragma "makeinitialized"
                    If Symbol.Kind = SymbolKind.LocalVar Then
                        Dim ProcInfo As VBProcedure = ProjectItem.GetProcInfo(Symbol2)
                        If ProcInfo.IsLocalVariableGenerated(Symbol, True) Then Continue For

                        ' For loop variables, the pragmas were already processed while the
                        ' loop was emitted:
                        If ForEachExclusiveVariables.Contains(Symbol.Name.ToLower()) Then Continue For
                    End If

                    Symbol.EvalTypeSymbol(ProjectItem)

                    ' Locals take no access modifier. cmd is cleared before each Dim symbol is
                    ' converted.
                    If keyword = "dim" Then cmd = ""

                    Dim symbolText As String = ConvertSymbolCS(Symbol, cmd & Modifier, False)
                    Dim variableInitialization As String = ""

                    '----------------------------------------------------------------------------------
                    '
                    ' Handle symbols which must be initialized, unless they are arrays, fixed-length
                    ' strings or already created with "= new".
                    '
                    '----------------------------------------------------------------------------------
                    If keyword <> "static" AndAlso Not Symbol.IsArray AndAlso
                       Not Symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) AndAlso
                       Not symbolText.Contains(" = new") Then

                        Select Case keyword

                            ' Module-level variables:
                            Case "private", "public"

                                ' A constant assigned in Class_Initialize or Form_Initialize is
                                ' moved into the declaration. This is skipped for user controls
                                ' and for symbols with the DisableInitializeOptimization option.
                                If Not Symbol.GetOption("DisableInitializeOptimization") Then

                                    If ProjectItem.InitializeStatementIndex >= 0 AndAlso
                                       Not ProjectItem.RendersAsUserControl() Then
                                        ' If the variable is assigned a constant in the Class/Form_Initialize event, the
                                        ' assignment will be removed and added to the symbol declaration.
                                        variableInitialization = FindConstantAssignment(ProjectItem.InitializeStatementIndex, Symbol, True)
                                    End If

                                    ' Initialize strings with an empty string:
                                    If variableInitialization = "" AndAlso Symbol.GetDefaultValueCS(symbolText, False, Nothing) = """""" Then
                                        ' The VB literal """""" is the two-character text "",
                                        ' which is an empty C# string literal.
                                        variableInitialization = """"""
                                    End If

                                    ' Convert WithEvents assignments to C#:
                                    If Symbol.TestModifiers(SymbolModifiers.WithEvents) AndAlso Not Symbol.IsGdiFont(False) Then

                                        ' Expects "scope type name" with no initializer. The named
                                        ' groups give the type and field name that the generated
                                        ' property wrapper uses.
                                        Dim eventsMatch As Match = Regex.Match(symbolText, "^\s*(private|internal|public)\s+(?<type>\S+)\s+(?<name>\S+)\s*$")
                                        Dim symbolName As String = eventsMatch.Groups("name").Value
                                        Dim typeName As String = eventsMatch.Groups("type").Value
                                        Dim innerField As String = symbolName & "_InnerField"
                                        Dim Eventhandlers As String = GetEventHandlersInitializationCS(innerField, Symbol)

                                        symbolText = OutputCode.FormatCode("private §0 §1", typeName, innerField)

                                        If variableInitialization.Length > 0 Then
                                            ' The initializer moves to the inner field, because
                                            ' the property declaration cannot carry it.
                                            symbolText &= " = " & variableInitialization : variableInitialization = ""
                                        End If

                                        ' The WithEvents field becomes a private "_InnerField"
                                        ' behind a property. The setter returns early if the value
                                        ' is unchanged, detaches the handlers from the old object
                                        ' (every "+=" turned into "-="), assigns the new object,
                                        ' and attaches the handlers to it.
                                        symbolText &= OutputCode.FormatCode(";§n§n§0 §1 §2§n{§n§tget§n§t{§n§t§treturn §3;§n§t}§n§tset§n§t{§n" &
                                            "§t§tif (object.Equals(§3, value))§n§t§t§treturn;§n§t§tif (§3 != null)§n§t§t{§n" &
                                            "§4§t§§t}§n§t§t§3 = value;§n§t§tif (§3 != null)§n§t§t{§n§5§t§§t}§n§t}§n}§n§n",
                                            keyword, typeName, symbolName, innerField, Eventhandlers.Replace("+=", "-="), Eventhandlers)
                                    End If
                                End If

                            ' Local variables get an initial value if they need one.
                            Case "dim"

                                ' Add the 'Class' suffix to external types that require it:
                                If Symbol.IsAutoInstancing AndAlso Symbol.GetBooleanPragma("autonew", False) AndAlso
                                   Symbol.TypeSymbol.IsExternal AndAlso Symbol.TypeSymbol.TestModifiers(SymbolModifiers.UseClassSuffix) Then

                                    ' Appends "Class" to a qualified external type name unless it
                                    ' already ends with Class. For example, "Lib.Thing x" becomes
                                    ' "Lib.ThingClass x".
                                    symbolText = Regex.Replace(symbolText, "^[ \t]*(?<type>\w+\.\w+)\b(?<!Class)(?<rest>.+)$", "${type}Class${rest}")
                                End If

                                variableInitialization = FindConstantAssignment(statIndex, Symbol, True)

                                ' Add an instanciation or an optional "= new()" block if necessary:
                                Dim isAssigned As Boolean = False

                                If variableInitialization.Length <= 0 Then

                                    If Symbol.TypeSymbol.Kind = SymbolKind.Type Then
                                        ' UDTs are instantiated as needed.
                                        Dim param As String = IIf(Symbol.IsUDTRequiringInitialization(ProjectItem, False), "true", "")
                                        ' The first word of a local declaration is its type, so a
                                        ' UDT is created as "new T()", or as "new T(true)" when it
                                        ' requires initialization.
                                        variableInitialization = OutputCode.FormatCode("new §0(§1)", symbolText.Split(" "c)(0), param)

                                    ElseIf Not IsSymbolAssigned(statIndex + 1, Symbol, isAssigned) OrElse isAssigned Then

                                        variableInitialization = Symbol.GetDefaultValueCS(symbolText, False, Converter)
                                    End If
                                End If

                                ProjectItem.GetProcInfo(Symbol2).AddGeneratedVariable(Symbol)
                        End Select
                    End If

                    If variableInitialization.Length <= 0 Then
                        If Symbol.IsVB6Variant Then
                            ' A non-array Variant starts as VB6Variant.Empty. A Variant array gets
                            ' no initializer here.
                            If Not Symbol.IsArray Then variableInitialization = "VB6Variant.Empty"

                        ElseIf keyword = "dim" AndAlso Symbol.IsArray AndAlso Not symbolText.Contains("= new") Then
                            ' A C# local must be definitely assigned before use, so a local array
                            ' declared without "= new" is initialized to null.
                            variableInitialization = "null"
                        End If
                    End If

                    '----------------------------------------------------------------------------------
                    ' Generate a Public property in an interface:
                    '----------------------------------------------------------------------------------
                    If keyword = "public" AndAlso ProjectItem.GeneratesInterface() AndAlso
                       Symbol.TypeSymbol.Kind <> SymbolKind.Type Then

                        ' In a class that generates an interface, a public field becomes an
                        ' interface property implemented over a private backing field. When the
                        ' optional "new" group matches, the getter creates the object lazily.
                        Dim propertyMatch As Match = Regex.Match(symbolText, "^\s*public\s+(?<type>\S+)\s+(?<name>\S+)(\s*=\s*(?<new>new))?$", RegexOptions.IgnoreCase)
                        Dim symbolName As String = propertyMatch.Groups("name").Value
                        Dim typeName As String = propertyMatch.Groups("type").Value

                        OutputCode.AppendCode(InterfaceCode, "§t§1 §0 {get; set;}§n", symbolName, typeName)

                        Dim innerField As String = symbolName & "_InnerField"
                        If variableInitialization.Length > 0 Then variableInitialization = " = " & variableInitialization

                        symbolText = VBWarning.GetRemarkText(Symbol, VB6WarningID.SymbolHasDifferentBehavior, 0, Symbol.Name) &
                                     OutputCode.FormatCode("private §1 §0§4;§n§npublic §1 §2§n{§n§tget§n§t{§n",
                                                           innerField, typeName, symbolName, TranslateHelpers.RenameIfReserved(ProjectItem.Name, False), variableInitialization)

                        If propertyMatch.Groups("new").Length > 0 Then
                            symbolText &= OutputCode.FormatCode("§t§tif (§0 == null ) §0 = new §1();§n", innerField, typeName)
                        End If

                        symbolText &= OutputCode.FormatCode("§t§treturn §0;§n§t}§n§tset§n§t{§n§t§t§0 = value;§n§t}§n}§n§n", innerField)

                    ElseIf variableInitialization.Length > 0 Then
                        symbolText &= " = " & variableInitialization
                    End If

                    ' Property wrappers already end with "}" or ";" and are followed by a blank
                    ' line. Plain fields end with "; ".
                    If symbolText.Contains("_InnerField") Then
                        If Not Regex.IsMatch(symbolText, "[;}]\s*$") Then symbolText &= ";"
                        symbolText &= OutputCode.FormatCode("§n§n")
                    Else
                        symbolText &= "; "
                    End If

                    ' Each line prepends, so the final order is custom attributes, then Hidden,
                    ' then DispId, then the declaration.
                    If keyword = "public" Then symbolText = GenerateDispIdAttribute(Symbol, False) & symbolText
                    symbolText = GenerateHiddenAttribute(Symbol) & symbolText
                    symbolText = GenerateCustomAttributes(Symbol, False) & symbolText

                    ' Add a line break before each new variable:
                    If txtCommand.Length > 0 Then
                        txtCommand &= vbCrLf
                    End If

                    Dim warningText As String = GetUnusedMemberWarning(Symbol, symbolText, False, MigrationMode.Off)

                    If ProjectItem.InferredTypes.ContainsKey(Symbol) Then
                        warningText &= VBWarning.GetRemarkText(Nothing, VB6WarningID.VariableTypeIsInferred, 0, Symbol.NetName)
                    End If

                    ' Append the generated code:
                    txtCommand &= warningText & symbolText
                Next Symbol

            Case "redim", "redim preserve"

                txtCommand = ""

                ' Convert the names of the variables or object to redim.
                For Each arg As VBArgument In stat.Arguments

                    ' The first argument is the name of the array variable:
                    Symbol = arg.Operands(0).GetRightmostOperand(Nothing).Symbol
                    Dim variableName As String = Me.ConvertExpressionCS(arg.Operands(0), ArgumentKind.Array, Nothing, "")

                    Dim indices As VBArgument() = arg.Operands(1).Operands.ToArray()

                    ' A plain Redim of a native array becomes "x = new T[n]". Preserve, VB6Array
                    ' and arrays requiring initialization go through the Redim helper by
                    ' reference.
                    If keyword = "redim" AndAlso Symbol.IsArray() AndAlso Not Symbol.IsArrayRequiringInitialization(ProjectItem, True) AndAlso Not Symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then

                        If Symbol.IsArray OrElse Not Symbol.IsVB6Variant Then

                            ' A plain 'Redim' statement is converted to a 'new' operator:
                            Dim RedimText As String = ConvertIndicesCS(Symbol, False, indices, False)

                            txtCommand &= OutputCode.FormatCode("§0 = new §1[§2]", variableName, ConvertSymbolTypeCS(Symbol, False, False, False, False), RedimText)
                            txtCommand &= "; "

                            Continue For
                        End If
                    End If

                    ' Convert the parameter of the redim statement:
                    Dim RedimName As String = IIf(keyword = "redim", "Redim", "RedimPreserve")
                    Dim parameter As String = ConvertIndicesCS(Symbol, True, indices, False)

                    txtCommand &= OutputCode.FormatCode("§h.§0(ref §1, §2)", RedimName, variableName, parameter)
                    txtCommand &= "; "
                Next arg

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            '----------------------------------------------------------------------------------
            ' Process an event definition inside a class.
            '----------------------------------------------------------------------------------
            Case "event"

                Dim eventName As String = Symbol.NetName
                Dim eventHandlerName As String = Nothing

                ' Delegate names are cached per event symbol. On a first lookup the declaration
                ' uses the unqualified name, and the dictionary stores the name qualified with the
                ' library for later lookups.
                If Not Solution.EventDelegates.TryGetValue(Symbol, eventHandlerName) Then
                    ' The event delegate was not yet assigned to this event.
                    Dim libraryName As String = Nothing
                    eventHandlerName = ProjectItem.GetEventDelegateName(Symbol, True, False, libraryName)
                    Solution.EventDelegates.Add(Symbol, libraryName & "." & eventHandlerName)
                End If

                '------------------------------------------------------------------------------------------
                ' Add the event declaration:
                '------------------------------------------------------------------------------------------
                txtCommand = GenerateHiddenAttribute(Symbol)
                txtCommand &= OutputCode.FormatCode("§0§1event §2 §3;", Symbol.ScopeText, GetShadowsPrefix(eventName), eventHandlerName, eventName)

            '----------------------------------------------------------------------------------
            ' Process Sub and Function keywords as part of a
            ' XXX Sub ... End Sub, XXX Function ... End Function
            ' declaration.
            '----------------------------------------------------------------------------------
            Case "sub", "function"

                ' Make the Sub Main() method public.
                Dim makeMainPublic As Boolean = (Symbol.Kind = SymbolKind.Sub AndAlso EqualStrings(Symbol.Name, "Main") AndAlso ProjectItem.Kind = ProjectItemKind.Module)
                If makeMainPublic Then Symbol.Scope = SymbolScope.Public

                ' Get the scope and return type of the function:
                Dim returnType As String = "void "
                Dim Scope As String = Symbol.ScopeText
                Dim methodName As String = Symbol.NetName
                Dim shadowsPrefix As String = GetShadowsPrefix(methodName)

                If Symbol.IsFunction() Then
                    returnType = ConvertSymbolTypeCS(Symbol, False, False, False, True) & " "
                Else
                    If EndsWithAnyOf(methodName, "_initialize_vb6", "_terminate_vb6") Then
                        If ProjectItem.HasDesigner OrElse ProjectItem.Kind = ProjectItemKind.DataEnvironment Then

                            ' Override the constructor if the class has a designer.
                            Scope = "protected override "
                            shadowsPrefix = ""
                        End If

                    ElseIf ProjectItem.Kind = ProjectItemKind.UserControl AndAlso IsAnyOf(Symbol.Name,
                                "UserControl_InitProperties", "UserControl_ReadProperties", "UserControl_WriteProperties") OrElse
                           ProjectItem.Kind = ProjectItemKind.UserDocument AndAlso IsAnyOf(Symbol.Name,
                                "UserDocument_InitProperties", "UserDocument_ReadProperties", "UserDocument_WriteProperties") Then

                        ' Tag predefined events with the "override" keyword:
                        Scope = "protected override "
                        shadowsPrefix = ""
                        AppendWarning(VB6WarningID.ConstructorMustBeRewritten)
                    End If
                End If

                ' Change a faulty default return property into a property:
                If keyword = "function" AndAlso Symbol.IsDefaultProperty() Then

                    ' A function marked as the default property is turned into a read-only
                    ' property. It is emitted as an indexer through the "this[...]" template.
                    Symbol.Kind = SymbolKind.Property
                    Symbol.SetModifiers(SymbolModifiers.ReadOnly)

                    Dim tmpText As String = ""
                    CheckPropertyParameters(Symbol, VB6WarningID.ReturnTypeOfPropertyMustMatchValueType, tmpText, Nothing)
                End If

                If keyword = "function" AndAlso ProjectItem.InferredTypes.ContainsKey(Symbol.GetReturnSymbol()) Then

                    AppendWarning(VB6WarningID.VariableTypeIsInferred, Symbol.Name)
                End If

                ' Get the command string:
                Dim Command As String = "§0§1§2§3(§4)"
                ' Properties are declared as indexers, so their parameters become the indexer
                ' arguments.
                If Symbol.Kind = SymbolKind.Property Then Command = "§0§1§2this[§4]"
                Dim ProcDeclaration As String _
                    = OutputCode.FormatCode(Command, Scope & GetStaticKeywordCS(),
                                            shadowsPrefix, returnType, methodName, ConvertSymbolList(Symbol.Parameters, Nothing))

                txtCommand &= ProcDeclaration

                ' Override the method name or add the necessary interfaces if required:
                GenerateWellKnownMemberCS(Symbol, txtCommand)
                txtCommand = AdjustMemberDeclarationCS(Symbol, txtCommand)

                ' Rename event handler list for shadowed events:
                txtCommand = FixEventSignatureCS(txtCommand)

                ' C# requires a get/set pair after each property declaration:
                If Symbol.Kind = SymbolKind.Property Then txtCommand &= OutputCode.FormatCode("§n{§n§tget§n")

                ' Add the static constructor and the STAThread attribute if the "Main" method is public:
                If makeMainPublic Then

                    ' Rewrite the signature of the Main() method so that it matches the .NET definition:
                    txtCommand = Regex.Replace(txtCommand, "\bMain\(", "Main(", RegexOptions.IgnoreCase)
                    ' The static constructor and the STAThread attribute are placed in front of a
                    ' public Main.
                    txtCommand = GetStaticConstructorCode(ProjectItem) & OutputCode.FormatCode("§n§n[STAThread()]§n") & txtCommand
                End If

                txtCommand = GenerateDispIdAttribute(Symbol, False) & GenerateHiddenAttribute(Symbol) & txtCommand
                ' The final prefix order is description, annotation, custom attributes, DispId,
                ' Hidden, then the declaration. Static variables and overloads go in front of all
                ' of them.
                txtCommand = GenerateDescriptionText(Symbol.Name) & GenerateAnnotationAttributeCS(Symbol) & GenerateCustomAttributesCS(Symbol, False) & txtCommand

                ProcessCodeBlockStartCS(Symbol, txtCommand, delimiter, returnType)

                '------------------------------------------------------------------------------------------
                ' Check whether the constructor or the destructor can be ignored.
                '------------------------------------------------------------------------------------------
                If EndsWithAnyOf(methodName, "_initialize_vb6") Then
                    ' Set a flag is the class has constructor:
                    If MethodCanBeIgnored(statIndex, False) Then
                        AppendWarning(VB6WarningID.ConstructorIsIgnored, Symbol.Name)
                        CurrentBlockRemoveMode = Symbol.GetEnumPragma(Of MigrationMode)("removeunusedmembers", MigrationMode.Off)
                    End If

                    HasClassInitialize = (CurrentBlockRemoveMode = MigrationMode.Off)

                ElseIf Symbol.Name = ProjectItem.SubTerminateName AndAlso MethodCanBeIgnored(statIndex, True) Then
                    AppendWarning(VB6WarningID.RecursiveCallDetected, ProjectItem.SubTerminateName)
                End If

                txtCommand = GenerateStaticVariablesCS(Symbol) & txtCommand
                txtCommand = GenerateOverloadsCS(Symbol, ProcDeclaration) & txtCommand

            '----------------------------------------------------------------------------------
            ' Process "End Sub" and "End Function"
            '----------------------------------------------------------------------------------
            Case "end sub", "end function"

                ' For a function converted into a property, End Function returns the value, closes
                ' the get block, and then closes the indexer block opened after the declaration.
                Dim isPropertyEnd As Boolean = (keyword = "end function" AndAlso Symbol2.Kind = SymbolKind.Property)

                If isPropertyEnd Then
                    EmitCode("return §0;§n", ReturnVariableName)
                End If

                ProcessCodeBlockEndCS(Symbol2, delimiter2)

                If isPropertyEnd Then txtCommand &= OutputCode.FormatCode("§n}")

                '----------------------------------------------------------------------------------
                ' Process "Exit Sub", "Exit Function" and "Exit Property"
                '----------------------------------------------------------------------------------
            Case "exit sub", "exit function", "exit property"

                ' Exit Property in Let or Set returns nothing. Exit Function and Exit Property in
                ' Get return the return variable.
                If keyword = "exit sub" OrElse (keyword = "exit property" AndAlso Symbol2.Kind <> SymbolKind.PropertyGet) Then
                    txtCommand = "return; "
                Else
                    txtCommand = OutputCode.FormatCode("return §0; ", ReturnVariableName)
                End If

                ' Add a label to exit the method:
                txtCommand = MethodExitCode & txtCommand

                '----------------------------------------------------------------------------------
                ' Process Property Get/Property Let/Property Set statements
                '----------------------------------------------------------------------------------
            Case "property get", "property let", "property set"

                ' Accessor bodies are collected in PropertyCodeBuilder. End Property reads them
                ' back and switches to ClassCodeBuilder.
                SetCodeBuilder(PropertyCodeBuilder, -1)
                delimiter = Nothing
                Dim returnType As String = ""
                If keyword = "property get" Then returnType = ConvertSymbolTypeCS(Symbol, False, False, False, True) & " "

                ProcessCodeBlockStartCS(Symbol, txtCommand, delimiter, returnType)
                ' The Let and Set accessors of one property are merged at End Property. Prefixing
                ' the Set body with "set_" keeps its label names distinct from those of the Let
                ' body.
                If Symbol.Kind = SymbolKind.PropertySet AndAlso
                   ProjectItem.Properties(Symbol.Name).LetSymbol IsNot Nothing Then _
                   LabelPrefix = "set_"

                txtCommand = GenerateStaticVariablesCS(Symbol) & txtCommand

            Case "end property"

                ProcessCodeBlockEndCS(Symbol2, delimiter2)

                Dim property_ As VBPropertyData = ProjectItem.Properties(Symbol2.Name)

                Dim propertyCode As String = GetCodeText() & " "
                ' Drops a leading blank line from the collected accessor code.
                propertyCode = Regex.Replace(propertyCode, "^\s+\r\n", "")

                Select Case Symbol2.Kind
                    Case SymbolKind.PropertyGet : property_.GetCode = propertyCode
                    Case SymbolKind.PropertyLet : property_.LetCode = propertyCode
                    Case SymbolKind.PropertySet : property_.SetCode = propertyCode
                End Select

                SetCodeBuilder(ClassCodeBuilder, -1)

                ' The property is generated only once every accessor that exists (Get, Let, Set)
                ' has its code collected. This happens at the End Property of the last accessor;
                ' earlier End Property statements produce no text.
                If (property_.GetSymbol Is Nothing OrElse property_.GetCode.Length > 0) AndAlso
                   (property_.LetSymbol Is Nothing OrElse property_.LetCode.Length > 0) AndAlso
                   (property_.SetSymbol Is Nothing OrElse property_.SetCode.Length > 0) Then
                    txtCommand = GeneratePropertyCodeCS(property_)
                End If

                '----------------------------------------------------------------------------------
                ' Process With statements
                '----------------------------------------------------------------------------------
            Case "with"

                Dim tmpDeclaration As String = Nothing
                codeText = ConvertExpressionCS(stat.Arguments(0), ArgumentKind.Object, Nothing, tmpDeclaration)

                ' Add the name of the object to a stack so that constructs like "With Form1.Command1"
                ' are detected and the remaining period in statements like ".Top = 0" replaced:
                ProjectItem.WithStack.Push(stat.Arguments(0))

                ' A nested With block that starts with a period is prefixed with the text of
                ' the enclosing With block:
                If codeText.StartsWith(".") Then
                    ' A nested With whose target starts with "." is prefixed with the text of the
                    ' enclosing With. For example, ".Frame1" inside "With Form1" gives
                    ' "Form1.Frame1".
                    codeText = ProjectItem.WithTextStack.Peek() & codeText
                End If

                ProjectItem.WithTextStack.Push(codeText)

                If Not WithArgumentRequiresTemporaryVariableCS(stat.Arguments(0)) Then
                    ' Names are indexed by the depth of WithStack after the push, so the outermost
                    ' With uses index 1.
                    WithVariableNames(ProjectItem.WithStack.Count) = codeText
                Else

                    ' The argument is assigned to a temporary local variable. Example:
                    '   With Array(Index) : .Value = 1 : End With
                    '
                    '   var tmpVar0001 = Array(Index);
                    '   tmpVar0001.Value = 1;
                    Dim symbol1 As VBSymbol = stat.Arguments(0).GetRightmostOperand(Nothing).Symbol

                    WithVariablesCount += 1
                    ' Each With that needs a temporary gets a new number, so nested or repeated
                    ' With blocks never share a variable.
                    Dim symbol3 As New VBSymbol(OutputCode.FormatCode(WithVariableName, WithVariablesCount), SymbolKind.LocalVar, Nothing, Nothing)
                    symbol3.TypeSymbol = symbol1.TypeSymbol
                    symbol3.ParentSymbol = Symbol2

                    WithVariableNames(ProjectItem.WithStack.Count) = symbol3.Name

                    ' An Icon property used as a With target is converted with ToBitmap before it
                    ' is assigned to the temporary.
                    If symbol1.Kind = SymbolKind.Property AndAlso symbol1.FullName = "Icon" Then
                        codeText &= ".ToBitmap()"
                    End If
                    txtCommand = OutputCode.FormatCode("§0 §1 = §2;§n", tmpDeclaration, symbol3.Name, codeText)
                End If

            Case "end with"

                ' WithStack and WithTextStack are pushed together at With and must be popped
                ' together here.
                ProjectItem.WithStack.Pop()
                ProjectItem.WithTextStack.Pop()

            Case "goto"

                txtCommand = OutputCode.FormatCode("goto §0;", ConvertLabel(stat.ArgumentText))

                Dim ProcInfo As VBProcedure = ProjectItem.GetProcInfo(Symbol2)
                ' Inside the method body, a Goto to the On Error label becomes a throw, because
                ' under try/catch conversion that label is turned into the catch block.
                If stat.ArgumentText = ProcInfo.OnErrorLabel AndAlso ProcInfo.InsideMethodBody Then
                    txtCommand = "throw new Exception();"
                End If

            Case "gosub"

                Dim labelName As String = stat.ArgumentText
                Dim gosubLabel As LabelInfo = ProjectItem.GetProcInfo(Symbol2).GetLabelInfo(labelName)

                If gosubLabel.MethodName.Length > 0 Then

                    ' If the Label has been moved to its own Sub then generate a call
                    ' to the routine.
                    txtCommand = OutputCode.FormatCode("§0(§1);", gosubLabel.MethodName, gosubLabel.GetArgumentsText(Me))
                    CheckIgnoreError(txtCommand)

                Else
                    txtCommand = ConvertGosubCS(statIndex, ConvertLabel(labelName), True, Nothing)
                    ' The delimiter is dropped unless the statement ends a line inside a
                    ' single-line If.
                    If Not InsideSingleLineIf OrElse delimiter <> vbCrLf Then delimiter = Nothing
                End If

            Case "on goto"
                txtCommand = ConvertOnGosubCS(statIndex, False)
                delimiter = Nothing
            Case "on gosub"
                txtCommand = ConvertOnGosubCS(statIndex, True)
                delimiter = Nothing

            Case "return"

                Dim ProcInfo As VBProcedure = ProjectItem.GetProcInfo(Symbol2)

                ' CodeBuilder differs from SaveCodeBuilder only while a label body moved to its
                ' own method is being emitted. At the top level of that method (an empty block
                ' stack), Return closes the separate method instead of emitting a return.
                If ProcInfo.OpenLabel IsNot Nothing AndAlso CodeBuilder IsNot SaveCodeBuilder Then

                    ' If the Label has been moved to its own Sub then generate the return:
                    If ProjectItem.CodeBlockStack.Count = 0 Then

                        ProcessEndOfSeparateMethodCS(Symbol2)
                    Else
                        ' The method contains an additional code block. We need a C# return statement.
                        txtCommand = "return;"
                    End If

                ElseIf ProcInfo.HasGosubs Then

                    ' In a procedure with GoSub, Return jumps to the common return handler.
                    ' LabelPrefix distinguishes Set accessor labels.
                    txtCommand = OutputCode.FormatCode("goto §0§1;", LabelPrefix, returnHandlerName)
                Else

                    AppendWarning(VB6WarningID.ReturnTypeOfGosubMustBeDetermined)
                    txtCommand = "Err.Raise(3);"
                End If

            Case "on error"

                ' For "On Error Resume Next", key is "Resume" and label is "Next". For "On Error
                ' GoTo 0", label is "0".
                Dim errorMatch As Match = Regex.Match(stat.CodeText, "\bOn\s+(Local\s+)?Error\s+(?<key>\S+)\s+(?<label>\S+)", RegexOptions.IgnoreCase)
                Dim keyword2 As String = errorMatch.Groups("key").Value
                Dim label As String = errorMatch.Groups("label").Value

                If Not IsAnyOf(label, "resume", "next", "0", "-1") Then
                    label = ConvertLabel(label)
                End If

                ' Generate the comment to replace the On Error statement:
                txtCommand = ""

                ' If the "On Error..." is a single-line statement following a label statement,
                ' the label receives the same comment as the "On Error" statement.
                If Not SingleLineStatement AndAlso statements(statIndex - 1).Keyword = "label§" Then
                    SingleLineStatement = True
                End If

                If IsAnyOf(label, "0", "-1") Then

                    ' Comment out the statement:
                    txtCommand &= PrefixIgnoredCS(stat.CodeText, SingleLineStatement, False)

                    If ConvertOnErrorResumeNextToLambdas Then
                        AppendWarning(VB6WarningID.CouldNotConvertResumeNext)
                    Else
                        AppendWarning(VB6WarningID.CodeRemovedByMigrationAssistant)
                    End If

                ElseIf MethodUsesTryCatch Then

                    ' Add the new "try" block.
                    txtCommand = GeneratePendingLocalSymbolsCS(Symbol2)
                    ' Opens the try block that the On Error label closes with a catch.
                    txtCommand &= "§ttry§n{§n" & PrefixIgnoredCS(stat.CodeText, SingleLineStatement, False)

                ElseIf ForceOnErrorGotoToTryCatch Then

                    ' Convert "On Error Goto XXX" without adding protection:
                    AppendWarning(VB6WarningID.UsageOfSetErrorMayNotBePresent)
                    txtCommand &= PrefixIgnoredCS(stat.CodeText, SingleLineStatement, False)
                Else

                    ' In other modes, only Resume Next produces code. Any other On Error produces
                    ' empty text.
                    If IsAnyOf(label, "next") Then txtCommand = OutputCode.FormatCode("§h.ClearError();")
                End If

            Case "resume"

                Dim resumeMatch As Match = Regex.Match(stat.CodeText, "\bResume\s+(?<label>\S+)", RegexOptions.IgnoreCase)
                Dim label As String = resumeMatch.Groups("label").Value

                ' A bare "Resume" leaves label empty.
                If Not IsAnyOf(label, "Next", "") Then
                    label = ConvertLabel(label)
                End If

                ' Outside try/catch mode, Resume produces no text.
                If MethodUsesTryCatch OrElse ForceOnErrorGotoToTryCatch Then

                    If IsAnyOf(label, "", "Next") Then

                        txtCommand = PrefixIgnoredCS(stat.CodeTextSingleLine, True, False)
                        AppendWarning(VB6WarningID.ResumeIsNotValidDuringRuntime)
                    Else
                        txtCommand = OutputCode.FormatCode("goto §0;", label)
                        AppendWarning(VB6WarningID.InfiniteLoopCouldOccur)
                    End If
                End If

            Case "let", "let§", "set"

                Symbol = stat.Arguments(0).Symbol

                ' Convert the statement:
                Dim assignKind As ArgumentKind = IIf(keyword = "set", ArgumentKind.Object, ArgumentKind.Scalar)
                txtCommand = ConvertAssignmentCS(stat, assignKind, "§0 = §1")

                If TranslateHelpers.UsesSetDefaultMember(txtCommand) Then

                    ' Ignore the change
                ElseIf Symbol.TestModifiers(SymbolModifiers.ReturnVariable) Then

                    ' Turn the assignment into a return statement if the method exits right after it:
                    Dim hasReturn As Boolean = False
                    ' When an assignment to the return variable is followed directly by Exit or
                    ' End Function or Property, it becomes a return statement. The lazy regex
                    ' replaces everything up to the first "=", so "Foo = a + b" becomes "return a
                    ' + b".
                    Dim nextIndex As Integer = ProjectItem.FindNextExecutableStatementIndex(statIndex, InsideSingleLineIf, True, hasReturn)
                    Dim nextKeyword As String = statements(nextIndex).Keyword

                    ' This rewrite is skipped when On Error Resume Next is converted to lambdas.
                    If Not ConvertOnErrorResumeNextToLambdas AndAlso
                        IsAnyOf(nextKeyword, "exit function", "end function", "exit property", "end property") Then

                        txtCommand = Regex.Replace(txtCommand, "^.+?=\s*", "return ")

                        ' Add a return label if needed:
                        If MethodExitCode.Length > 0 Then txtCommand = MethodExitCode & ": " & txtCommand

                        ' Fix code generated by the VB6 converter:
                        If stat.Arguments(1).Symbol.Kind = SymbolKind.LocalVar AndAlso txtCommand.Contains("CloneArray6(") Then
                            ' A local value returned directly does not need the CloneArray6 copy,
                            ' so the call is unwrapped back to its argument.
                            txtCommand = Regex.Replace(txtCommand, "\b" & TranslateHelpers.VB6SupportClassName & "\.CloneArray6\((?<arg>.+?)\)\s*$", "${arg}")
                        End If

                        ' Ignore exit statement if a "Exit Function" command is immediately followed
                        ' by "End Function" ... No sense doing both.
                        If Not hasReturn AndAlso nextKeyword.StartsWith("exit ") Then
                            ' When FindNextExecutableStatementIndex reports no return and the next
                            ' statement is an Exit, that statement is marked excluded so that it
                            ' emits nothing after the generated return.
                            statements(nextIndex).Keyword = "excluded§"
                        End If
                    End If

                ElseIf keyword <> "set" Then

                    RefactorAssignment(txtCommand, stat)
                End If

                ' Suggest a StringBuilder for string concatenations:
                If txtCommand IsNot Nothing AndAlso
                   Symbol.TypeName = "String" AndAlso
                   Symbol.EvalAssumedTypeSymbol(ProjectItem).FullName = "String" AndAlso
                   Regex.IsMatch(txtCommand, "^\s*(?<var>\w+)\s*(&=|\+=|=\s*\k<var>\s+[+&]\s+)") Then

                    ' The symbol is a string object (declared in Dim statement) and the converted
                    ' code is 'variable = variable & xxx', 'variable = variable + ...' or 'variable &= xxx'
                    ' or 'variable += xxx'. Such assignments are added more efficiently with a
                    ' StringBuilder:
                    If ProjectItem.CodeBlockStack.Contains("next") OrElse ProjectItem.CodeBlockStack.Contains("loop") Then

                        ' Emit a warning if the concatenation is inside a loop:
                        If Not StringBuilderCandidates.Contains(Symbol) Then
                            If Not Symbol.GetTextPragma("settype", "String").Contains("StringBuilder6") Then
                                AppendWarning(VB6WarningID.ConversionToStringBuilderWouldImproveCodePerformance, Symbol.NetName)
                            End If
                            StringBuilderCandidates.Add(Symbol)
                        End If
                    End If
                End If

                ' Close the statement by a semicolon:
                txtCommand &= "; "

                ' Find the destination symbol, which may receive an hidden "Err.Raise" statement:
                Symbol = stat.Arguments(0).GetRightmostOperand(Nothing).Symbol

                ' Find the value symbol, which may not.
                Dim valueSymbol As VBSymbol = stat.Arguments(1).GetRightmostOperand(Nothing).Symbol

                ' CheckIgnoreError is skipped for assigned constants (already handled) and for
                ' copies between variables of the same type. All other assignments may hide an
                ' Err.Raise, such as an overflow.
                If Symbol.IsVariableOrParameter(True) Then

                    ' Assigning a value to an integer (e.g. "Dim K As Integer : K = 1") may hide a
                    ' numeric overflow. This overflow is already processed in the case of a constant value is assigned:
                    If valueSymbol.IsKindOf(SymbolKind.Literal, SymbolKind.Const, SymbolKind.EnumItem) Then
                        ' No action, SetError() method already added.

                    ElseIf valueSymbol.IsVariableOrParameter(True) AndAlso Symbol.TypeSymbol Is valueSymbol.TypeSymbol Then
                        ' No action, this is a dumb conversion
                    Else

                        ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                        CheckIgnoreError(txtCommand)
                    End If
                Else
                    ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                    CheckIgnoreError(txtCommand)
                End If

            Case "lset"

                txtCommand = ConvertAssignmentCS(stat, ArgumentKind.Scalar, "§h.LSet(ref §0, §1); ")

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

                ' Display a diagnostic warning if a UDT was assigned:
                If stat.Arguments.Count >= 2 AndAlso stat.Arguments(0).Symbol.EvalTypeSymbol(ProjectItem) IsNot Nothing Then
                    If stat.Arguments(0).Symbol.TypeSymbol.Kind = SymbolKind.Type Then
                        AppendWarning(VB6WarningID.LSetOnUserDefinedTypeMayFail)
                    End If
                End If
            Case "rset"

                txtCommand = ConvertAssignmentCS(stat, ArgumentKind.Scalar, "§h.RSet(ref §0, §1); ")

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            '------------------------------------------------------------------------------------------
            ' Process If statements.
            '
            ' Check to see if we need to merge nested if statements into one statement. This optimizes
            ' the generated code and will handle cases like:
            '
            '   if (X)          if X and Y then
            '       if (Y)
            '
            '------------------------------------------------------------------------------------------
            Case "if", "if§"
                txtCommand = OutputCode.FormatCode("if ( §0 )", ConvertBooleanExpressionCS(stat.Arguments(0), False))

                delimiter = " "
                MergeNestedIfs(txtCommand, statements, statIndex)
                txtCommand &= OutputCode.FormatCode(" §n{§n")

            Case "elseif"
                txtCommand = OutputCode.FormatCode("}§nelse if ( §0 ) §n{§n", ConvertBooleanExpressionCS(stat.Arguments(0), False))
                delimiter = " "

            Case "else"
                delimiter = delimiter.Replace(":", "")
                txtCommand = "}§nelse §n{§n"
                delimiter = " "
                ' Inside a single-line If, "else" starts on a new line.
                If InsideSingleLineIf Then txtCommand = "§n" & txtCommand
            Case "while", "do while"
                txtCommand = OutputCode.FormatCode("while ( §0 )§n{§n", ConvertBooleanExpressionCS(stat.Arguments(0), False))
                ProcessLoopStart(cmd)

            Case "do"
                txtCommand = OutputCode.FormatCode("do§n{§n")
                ProcessLoopStart(cmd)

            Case "do until"
                ' The Until condition is negated by the True flag, so Do Until becomes a while
                ' loop.
                txtCommand = OutputCode.FormatCode("while ( §0 )§n{§n", ConvertBooleanExpressionCS(stat.Arguments(0), True))
                ProcessLoopStart(cmd)

            Case "end if", "wend"
                txtCommand = OutputCode.FormatCode("}§n")

            Case "loop while"
                txtCommand = OutputCode.FormatCode("}§n while ( §0 );§n", ConvertBooleanExpressionCS(stat.Arguments(0), False))
                ' End the while loop.
                ProcessLoopEnd(False, txtCommand)

            Case "loop until"
                txtCommand = OutputCode.FormatCode("}§n while ( §0 );§n", ConvertBooleanExpressionCS(stat.Arguments(0), True))
                ' End the while loop.
                ProcessLoopEnd(False, txtCommand)

            Case "loop"
                ' Generate the loop ending code and pop the blocking keyword from the
                ' blocking control stack.
                '
                ' If the closing statement was "LOOP" and the opening was a "Do" statement,
                ' close a do/while loop.
                txtCommand = "}§n"

                ' A bare Do...Loop has no condition, so it closes with "while ( true );".
                If LoopStatementKeyword.Count > 0 AndAlso LoopStatementKeyword.Peek() = "do" _
                    Then txtCommand &= "while ( true );"

                ProcessLoopEnd(False, txtCommand)

            Case "exit for", "exit do"
                '----------------------------------------------------------------------------------
                ' "Exit For/Do" is translated into "break". Inside a loop of the other kind or
                ' inside a switch block, a "break" would not leave the right loop: in these cases
                ' the statement jumps to a label placed after the loop.
                '----------------------------------------------------------------------------------
                txtCommand = "break;"

                If LoopStatementKeyword.Count > 0 Then
                    ' A "Do" or a "For" statement is present:
                    Dim ExitLoopKeyword As String = LoopStatementKeyword.Peek()

                    ' In C#, a break leaves the innermost loop or switch. It would leave the wrong
                    ' construct in two cases: when Exit Do sits inside a For, or Exit For inside a
                    ' Do, and when the innermost Select Case was opened at the current loop depth,
                    ' because the break would then only leave the switch. In those cases a goto to
                    ' a label after the target loop is generated instead.
                    If cmd.Contains("do") AndAlso ExitLoopKeyword.Contains("for") OrElse
                       cmd.Contains("for") AndAlso ExitLoopKeyword.Contains("do") OrElse
                       SelectCaseStack.Count > 0 AndAlso SelectCaseStack.Peek().LoopNestingLevel = LoopStatementKeyword.Count Then

                        ' Search the innermost loop of the same kind:
                        Dim loopKeywords() As String = New String(LoopStatementKeyword.Count - 1) {}
                        LoopStatementKeyword.CopyTo(loopKeywords, 0)
                        ' Stack.CopyTo writes the top of the stack first, so after the reverse
                        ' index 0 is the outermost loop and the last index is the innermost. The
                        ' loop below therefore walks from the innermost loop outwards.
                        Array.Reverse(loopKeywords)

                        For i As Integer = loopKeywords.Length - 1 To 0 Step -1

                            If cmd.Contains("do") AndAlso loopKeywords(i).Contains("do") OrElse
                               cmd.Contains("for") AndAlso loopKeywords(i).Contains("for") Then

                                ' A label number is allocated once per loop and reused by every
                                ' Exit in that loop. For example, two Exit Do statements in the
                                ' same Do, each nested in a For, both emit "goto ExitLoop_1;". If
                                ' no loop of the matching kind is found, the statement stays
                                ' "break;".
                                Dim LabelIdentifier As Integer = ExitLoopPendingLabels(i)
                                If LabelIdentifier = 0 Then
                                    ExitLoopCount += 1
                                    LabelIdentifier = ExitLoopCount
                                    ExitLoopPendingLabels(i) = LabelIdentifier
                                End If

                                ' Add a "goto" statement to the label after the loop:
                                txtCommand = OutputCode.FormatCode("goto ExitLoop_§0;", LabelIdentifier)
                                Exit For
                            End If
                        Next
                    End If
                End If

            Case "select case"
                '----------------------------------------------------------------------------------
                ' Handle Select Case - Case statements.  Since C# doesn't allow case statements
                ' to use variables there are two ways to convert.
                '  1) Keep track of select case .. case .. case as a "if then else" if/else ifs
                '     later case values are variables.
                '  2) Otherwise, generate a switch statement.
                '----------------------------------------------------------------------------------

                Dim select_case_variable As VBArgument = stat.Arguments(0)
                Dim select_case_expression_type As String = Nothing
                Dim select_case_expression As String = ConvertExpressionCS(select_case_variable, ArgumentKind.Scalar, Nothing, select_case_expression_type)

                ' Evaluate the select case type symbol and store it to avoid useless evaluations
                ' for each case.
                select_case_variable.GetRightmostOperand(Nothing).Symbol.EvalTypeSymbol(ProjectItem)
                ' The loop depth is stored so that Exit For or Exit Do can tell whether this
                ' switch lies directly inside the innermost loop.
                Dim info As SelectCaseInfo = New SelectCaseInfo With {.Symbol = select_case_variable.Symbol, .Expression = select_case_expression, .ExpressionType = select_case_expression_type, .LoopNestingLevel = LoopStatementKeyword.Count}
                SelectCaseStack.Push(info)

                ' Evaluate if a switch cannot be used at each "Select Case" expression:
                info.UseIf = SelectCaseRequiresIfBlockCS(statIndex)

                If Not info.UseIf Then
                    txtCommand = OutputCode.FormatCode("switch ( §0 )§n{", select_case_expression)
                Else

                    ' In if/else mode the selector is repeated in every Case condition. Any
                    ' expression other than a variable, parameter, constant or literal is
                    ' therefore evaluated once into a temporary switch variable.
                    If Not select_case_variable.Symbol.IsVariableComponentOrParameter(False) AndAlso
                       Not select_case_variable.Symbol.IsKindOf(SymbolKind.Const, SymbolKind.Literal) Then

                        SwitchVariablesCount += 1
                        Dim variableName As String = OutputCode.FormatCode(SwitchVariableName, SwitchVariablesCount)
                        txtCommand = OutputCode.FormatCode("§0 §1 = §2;", select_case_expression_type, variableName, select_case_expression)
                        select_case_expression = variableName
                    End If

                    info.Expression = select_case_expression
                End If

                ' Reset by the first Case. It keeps a break or "} else" from being emitted before
                ' the first branch.
                WaitingForFirstCase = True

            Case "case else"
                If Not SelectCaseStack.Peek().UseIf Then

                    ' No break is added before the first case, or after a case whose last
                    ' statement was a jump, where the break would be unreachable.
                    If Not WaitingForFirstCase AndAlso Not StartOfUnreachableCode Then
                        ' Close a previous case block with a break statement:
                        txtCommand = OutputCode.FormatCode("§tbreak;§n")
                    End If

                    txtCommand &= OutputCode.FormatCode(" default:")
                Else

                    txtCommand = OutputCode.FormatCode("}§nelse§n{")
                End If

            Case "case"

                txtCommand = ""
                Dim info As SelectCaseInfo = SelectCaseStack.Peek()

                If Not info.UseIf Then

                    If Not WaitingForFirstCase AndAlso Not StartOfUnreachableCode Then
                        ' Close a previous case block with a break statement:
                        txtCommand = OutputCode.FormatCode("§tbreak;§n")
                    End If

                    For Each arg As VBArgument In stat.Arguments

                        ' Add a case value:
                        Dim valueTypeInfo As String = Nothing
                        Dim value As String = ConvertExpressionCS(arg, ArgumentKind.Scalar, Nothing, valueTypeInfo)

                        Dim param As New VBArgument(info.Symbol, ArgumentKind.Scalar)
                        value = Converter.ConvertAssignmentValueCS(value, ArgumentKind.Scalar, arg, info.Symbol, param, valueTypeInfo, True)

                        ' C# rejects duplicate case labels. A value already used in this Select
                        ' Case, once converted, is not emitted again.
                        If Not info.CaseValues.Contains(value) Then
                            txtCommand &= OutputCode.FormatCode("case §0: ", value)
                            info.CaseValues.Add(value)
                        End If
                    Next arg
                Else

                    If Not WaitingForFirstCase Then _
                        txtCommand = OutputCode.FormatCode("}§nelse ")

                    ' Each case value becomes a condition; the conditions are joined by "||".
                    ' Example:
                    '   Case "b", "a"
                    '   =>
                    '   if ( Data == "b" || Data == "a" )
                    Dim tokens As String() = stat.GetTokens(False)
                    Dim prefix As String = "if ( "
                    ' Token 0 is the Case keyword, so j starts at the first value token. It is
                    ' kept in step with the argument index: it moves past "Is" and its operator,
                    ' then past the "," or "To" that FindToken locates.
                    Dim j As Integer = 1

                    For i As Integer = 0 To stat.Arguments.Count - 1

                        Dim compareOperator As String = "="
                        If EqualStrings(tokens(j), "Is") Then
                            j += 1
                            If IsAnyOf(tokens(j), "<>", "<", "<=", ">", ">=") Then
                                compareOperator = tokens(j)
                            End If
                        End If

                        j = ParseHelpers.FindToken(tokens, j + 1, ",", "To", "")

                        ' A range starts with a ">=" comparison:
                        If EqualStrings(tokens(j), "To") Then
                            compareOperator = ">="
                        End If

                        ' Get the compare conditon
                        Dim compareText2 As String = Nothing
                        Dim compareText3 As String = ConvertExpressionCS(stat.Arguments(i), ArgumentKind.Scalar, Nothing, compareText2)
                        Dim condition As String

                        ' If the case value is expressed as an And/Or expression
                        If EqualStrings(info.Expression, "true") Then
                            condition = compareText3

                        Else
                            ' Compound case values are parenthesized before being compared. For
                            ' example, "a + 1" becomes "(a + 1)".
                            If Regex.IsMatch(compareText3, "[ =<>+*/\(\)-]") Then
                                compareText3 = EmbedInParenthesis(compareText3)
                            End If

                            condition = Converter.CoerceComparisonArgumentsCS(compareOperator, info.Expression, info.ExpressionType, compareText3, compareText2)
                        End If

                        If EqualStrings(tokens(j), "To") Then

                            ' Get the upper boundary of the interval.
                            i += 1
                            compareText3 = ConvertExpressionCS(stat.Arguments(i), ArgumentKind.Scalar, Nothing, compareText2)

                            condition &= " && " & Converter.CoerceComparisonArgumentsCS("<=", info.Expression, info.ExpressionType, compareText3, compareText2)

                            ' Parentheses are added only when the Case has more than two
                            ' arguments. For example, "Case 1 To 5, 9" gives "(x >= 1 && x <= 5)
                            ' || x == 9", with the equality text produced by
                            ' CoerceComparisonArgumentsCS.
                            If stat.Arguments.Count > 2 Then condition = OutputCode.FormatCode("(§0)", condition)

                            j = ParseHelpers.FindToken(tokens, j + 1, ",", "To", "")
                        End If

                        ' Add a separator between case values
                        txtCommand &= prefix & condition

                        ' Skips the "," separator so that j points at the next value.
                        j += 1
                        prefix = " || "
                    Next

                    txtCommand &= OutputCode.FormatCode(" )§n{")
                End If

                WaitingForFirstCase = False

            Case "end select"
                '----------------------------------------------------------------------------------
                ' Generate the correct statement that completes the 'switch' construct.
                '----------------------------------------------------------------------------------
                If Not SelectCaseStack.Peek().UseIf AndAlso
                   Not WaitingForFirstCase AndAlso Not StartOfUnreachableCode Then

                    txtCommand = OutputCode.FormatCode("§t§tbreak;§n")
                End If

                ' Close the construct.
                txtCommand &= "}§n"
                SelectCaseStack.Pop()

            Case "call", "call§"

                ' The statement is either 'xxx' or 'xxx(...)':
                txtCommand = ConvertExpressionCS(stat.Arguments(0), ArgumentKind.Object, Nothing, "")

                ' Add the parentheses of the method call if missing:
                If Not txtCommand.EndsWith(")") Then txtCommand &= "()"
                txtCommand = TranslateHelpersCS.DropInvokeGetDefault(txtCommand) & ";"
                FixMethodCallCS(stat, txtCommand)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "raiseevent"

                Dim Symbol1 As VBSymbol = stat.Arguments(0).Symbol

                Dim parameters As String = ConvertExpressionCS(stat.Arguments(0), ArgumentKind.Event, Nothing, "")
                Dim param As String = GetTemporaryVariablePreAssignmentsCS()

                If Not ProjectItem.GenerateEventDispatchers() Then

                    ' The event is raised only when it has subscribers, since invoking a null
                    ' delegate throws.
                    txtCommand = OutputCode.FormatCode("if (§0 != null)§n{§n§t§1§2;§n}§n", Symbol1.NetName, param, parameters)
                Else
                    ' Replace the event call by a call to the event dispatcher, which
                    ' checks for null handlers, e.g. :
                    '
                    '   RaiseEvent Something(X, Y)
                    '   =>
                    '   SomethingClass_EventDispatcher.Raise(this, "Something", X, Y);

                    Dim delegateName As String = ProjectItem.GetEventDelegateName(Symbol1, True, False, Nothing)
                    Dim handlerName As String = delegateName.Replace("EventHandler", "EventDispatcher")

                    ' Keeps only the text between the outer parentheses. For example,
                    ' "Something(X, Y)" gives "X, Y". A call without arguments yields "", so no
                    ' separator is added.
                    Dim matches As Match = Regex.Match(parameters, "^\w+?\((?<args>.+)\)$")
                    parameters = matches.Groups("args").Value

                    If parameters.Length > 0 Then parameters = ", " & parameters

                    txtCommand = OutputCode.FormatCode("§0§1.Raise(this as IVB6Component, ""§2""§3);", param, handlerName, Symbol1.NetName, parameters)
                End If

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "for"
                Dim argArray(stat.Arguments.Count - 1) As String
                Dim argTypes(argArray.Length - 1) As String
                Dim argKind As VBArgument = stat.Arguments(0)
                Dim symbol1 As VBSymbol = stat.Arguments(0).Symbol
                argArray(0) = ConvertExpressionCS(stat.Arguments(0), ArgumentKind.Scalar, Nothing, argTypes(0))

                For i As Integer = 1 To stat.Arguments.Count - 1
                    argArray(i) = ConvertExpressionCS(stat.Arguments(i), ArgumentKind.Scalar, argKind, argTypes(i))
                    argArray(i) = Converter.ConvertAssignmentValueCS(argArray(i), ArgumentKind.Scalar, stat.Arguments(i), symbol1, argKind, argTypes(i), True)
                Next

                Dim valueType As String = ""
                Dim sufix As String = ""
                Dim counterVariableIdentifier As String = argArray(0)
                Dim counterVariableStartValue As String = argArray(1)
                Dim counterVariableEndValue As String = argArray(2)
                Dim increment As String = ""

                ProcessLoopStart(cmd)

                ' Placeholders: §0 alias type, §1 counter, §2 alias suffix, §3 start, §4 end, §5
                ' step.
                txtCommand = "for (§0§1§2 = §3; §1§2 <= §4; §1§2++)"

                ' The comparison direction depends only on whether the converted step text starts
                ' with "-". "1" gives "++", "-1" gives "--", "-2" gives ">=" with "-= 2", and any
                ' other step gives "<=" with "+=". A step held in a variable is treated as
                ' ascending.
                If argArray.Length = 4 AndAlso argArray(3) <> "1" Then
                    increment = argArray(3)
                    If Not increment.StartsWith("-") Then
                        txtCommand = "for (§0§1§2 = §3; §1§2 <= §4; §1§2 += §5)"
                    ElseIf increment = "-1" Then
                        txtCommand = "for (§0§1§2 = §3; §1§2 >= §4; §1§2--)"
                    Else
                        increment = increment.Substring(1)
                        txtCommand = "for (§0§1§2 = §3; §1§2 >= §4; §1§2 -= §5)"
                    End If
                End If

                txtCommand &= "§n{"

                ' A Variant counter, or one reached through a default member, loops on a double
                ' alias that is copied to the real variable at the top of each pass. For example:
                ' "for (double i_Alias = 1; i_Alias <= 10; i_Alias++) { i = i_Alias;".
                If stat.Arguments(0).Symbol.IsVariant() OrElse
                   TranslateHelpers.GetDefaultMemberArgument(argArray(0)) IsNot Nothing Then

                    valueType = "double "
                    sufix = "_Alias"
                    txtCommand &= "§n§t§1 = §1§2;"

                ElseIf stat.Arguments(0).GetTypeName(ProjectItem, Nothing) = "Date" Then

                    ' A Date counter loops on a double alias. Its bounds are converted to double,
                    ' and each pass assigns the alias back through DoubleToDate.
                    Dim valueSymbol As New VBSymbol(argArray(0), SymbolKind.LocalVar, Nothing, GetType(Double))

                    valueType = "double "
                    sufix = "_Alias"
                    counterVariableStartValue = Converter.ConvertAssignmentValueCS(argArray(1), ArgumentKind.Scalar, stat.Arguments(1), valueSymbol, Nothing, "", False)
                    counterVariableEndValue = Converter.ConvertAssignmentValueCS(argArray(2), ArgumentKind.Scalar, stat.Arguments(2), valueSymbol, Nothing, "", False)

                    txtCommand &= "§n§t§1 = §h.DoubleToDate(§1§2);"
                End If

                txtCommand = OutputCode.FormatCode(txtCommand, valueType, counterVariableIdentifier, sufix, counterVariableStartValue, counterVariableEndValue, increment)

                ' Nothing marks a For loop, so the matching Next has no foreach variable to set to
                ' null. Every For and For Each must push exactly one entry, because Next pops one
                ' per closed loop.
                ForeachVariables.Push(Nothing)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreErrorExpr(txtCommand)

            Case "for each"

                Dim Args As String() = ConvertExpressions(stat, ArgumentKind.Object)

                Dim variableType As String = "object"
                Dim variableName As String = Args(0)
                Dim collectionName As String = Args(1)
                Dim aliasValue As String = "_var"
                Dim aliasAffectationText As String = "§n§t§1 = §1§2;"

                ProcessLoopStart(cmd)

                ' Variables tagged as exclusive to the loop get neither an alias nor an assignment:
                Dim forEachVariableName As String = stat.Arguments(0).Symbol.Name
                Dim isVariableTagged As Boolean = ForEachExclusiveVariables.Contains(forEachVariableName.ToLower())

                If isVariableTagged Then
                    aliasValue = ""
                    aliasAffectationText = ""
                End If

                Dim vb6type As VBSymbol = stat.Arguments(0).Symbol

                ' Do not type the loop variable if it is a variant, an object or a control:
                If Not IsAnyOf(vb6type.TypeName, "Variant", "Object", "Control") Then
                    variableType = ConvertSymbolTypeCS(vb6type, False, False, False, False)
                End If

                Dim foreachTemplate As String = "foreach (§0 §1§2 in §3)§n{"
                Select Case True

                    ' A loop variable that is a member cannot be a foreach variable. The loop uses
                    ' the last member name plus "_var", and the body assigns that to the member.
                    ' For example, "For Each o.Item In c" gives "foreach (object Item_var in c) {
                    ' o.Item = Item_var;".
                    Case variableName.Contains(".")
                        ' The loop variable is a member: the loop uses an alias, which is assigned
                        ' to the member in the loop body.
                        Dim parts As String() = variableName.Split("."c)
                        Dim defaultPropertyName As String = parts(parts.Length - 1)

                        foreachTemplate = foreachTemplate.Replace("§1", defaultPropertyName)
                        aliasValue = "_var"
                        aliasAffectationText = OutputCode.FormatCode("§t§0 = §1§2;", variableName, defaultPropertyName, aliasValue)

                    Case vb6type.IsVariant AndAlso vb6type.IsVB6Variant()

                        aliasValue = "_var"
                        ' A VB6Variant loop variable gets a "_var" alias that is wrapped with
                        ' CVar. It is declared inside the loop unless the variable is tagged as
                        ' exclusive.
                        aliasAffectationText = IIf(Not isVariableTagged, "§n§t§1 = §h.CVar(§1§2);", "§n§tVB6Variant §1 = §h.CVar(§1§2);")

                    Case ForeachVariableIsAssigned(statIndex, stat.Arguments(0).Symbol)
                        aliasValue = "_var"
                        aliasAffectationText = IIf(Not isVariableTagged, "§n§t§1 = §1§2;", "§n§t§0 §1 = §1§2;")
                End Select

                Dim collectionSymbol As VBSymbol = stat.Arguments(1).GetRightmostOperand(Nothing).Symbol

                Select Case True

                    Case collectionSymbol.ArrayRank() > 1 AndAlso Not collectionSymbol.TestModifiers(SymbolModifiers.UseVB6Array)
                        ' Multi-dimensional arrays may not be enumerated as in VB6:
                        AppendWarning(VB6WarningID.ForEachMayNotProcessOptionalMultiDimensionalArrays)

                    Case collectionSymbol.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso
                         (collectionSymbol.TypeSymbol.Kind = SymbolKind.Form OrElse
                          collectionSymbol.TypeSymbol.Kind = SymbolKind.UserControl OrElse
                          IsAnyOf(collectionSymbol.TypeSymbol.Name, "Form", "MdiForm", "UserControl"))

                        ' Enumerating a form or a user control enumerates its controls:
                        collectionName &= ".Controls6"

                    Case collectionName.StartsWith(OutputCode.FormatCode("§h.Invoke")) OrElse
                         IsAnyOf(collectionSymbol.TypeName, "Object", "Variant")

                        ' For late-bound collections (Invoke results, Object or Variant), the
                        ' collection is cast to IEnumerable so that foreach compiles.
                        collectionName = OutputCode.FormatCode("(§0 as IEnumerable)", collectionName)
                End Select

                txtCommand = OutputCode.FormatCode(foreachTemplate & aliasAffectationText, variableType, variableName, aliasValue, collectionName)
                ForeachVariables.Push(vb6type)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreErrorExpr(txtCommand)

            Case "next"

                ' Check for the name of the iterated variable. Since loops may be nested,
                ' we must close each pending loop.
                txtCommand = "}§n"
                ProcessLoopEnd(True, txtCommand)

                Dim loopVariable As VBSymbol = ForeachVariables.Pop()

                If loopVariable IsNot Nothing AndAlso Not ForEachExclusiveVariables.Contains(loopVariable.Name.ToLower()) Then
                    txtCommand &= loopVariable.NetName & " = null;§n"
                End If

                ' "Next i, j" closes one extra loop per comma. Each extra loop pops its own
                ' ForeachVariables entry and drops one indent level.
                Dim names As String() = stat.CodeText.Split(","c)

                For i As Integer = 1 To names.Length - 1
                    txtCommand &= "}§n"
                    ProcessLoopEnd(True, txtCommand)

                    loopVariable = ForeachVariables.Pop()

                    If loopVariable IsNot Nothing AndAlso Not ForEachExclusiveVariables.Contains(loopVariable.Name.ToLower()) Then
                        txtCommand &= loopVariable.NetName & " = null;§n"
                    End If

                    CodeIndentLevel -= 1
                Next

            Case "end"
                txtCommand = OutputCode.FormatCode("§h.ApplicationExit(); ")
            Case "stop"
                txtCommand = "Debugger.Break(); "
            Case "error"
                '----------------------------------------------------------------------------------
                ' Convert the Error statement to a call to the VB6Error class.
                '----------------------------------------------------------------------------------
                Dim errorClassName As String = GetType(VB6Error).Name

                If EqualStrings(stat.CodeText.Trim(), "Error.Clear") Then
                    txtCommand = OutputCode.FormatCode("§0.Clear(); ", errorClassName)
                Else
                    txtCommand = errorClassName & ConvertFormatExpressions(".Raise(§0); ", stat, ArgumentKind.Scalar)
                End If

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

                '----------------------------------------------------------------------------------
                ' File Support Code
                '----------------------------------------------------------------------------------
            Case "name"

                txtCommand = OutputCode.FormatCode("§h.Rename") & ConvertFormatExpressions("(§0, §1); ", stat, ArgumentKind.Scalar)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

                ' Process Open statement
            Case "open"

                Dim Args As String() = ConvertExpressions(stat, ArgumentKind.Scalar)

                txtCommand = OutputCode.FormatCode("§h.FileOpen(§4, §0, OpenMode.§1, OpenAccess.§2, OpenShare.§3, §5); ", Args)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "close"

                Dim opJoin As String = ConvertFormatExpressions("{all}", stat, ArgumentKind.Scalar)

                ' Ignore the parameter if empty:
                If opJoin = OutputCode.FormatCode("§0.MissingValue", GetType(VB6VariantMethods).Name) Then opJoin = ""

                ' Close all open files or the given file handles.
                txtCommand = OutputCode.FormatCode("§h.FileClose(§0); ", opJoin)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "lock", "unlock"

                ' File Locking  Code (Note not fully supported)
                txtCommand = OutputCode.FormatCode("§h.File§0", Functions.ProperCase(cmd.TrimEnd())) &
                             ConvertFormatExpressions("({all});", stat, ArgumentKind.Scalar)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "input"
                Dim Args As String() = ConvertExpressions(stat, ArgumentKind.Input)
                ' Each variable gets its own FileInput call. Args(0) is the file number.
                For i As Integer = 1 To Args.Length - 1
                    txtCommand &= OutputCode.FormatCode("§h.FileInput(§0, ref §1); ", Args(0), Args(i))
                Next i

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "line input"
                ' Line Input is similar to an argument in a read statement
                Dim Args As String() = ConvertExpressions(stat, ArgumentKind.Input)

                ' If necessary, fixed string variables or fields are coerced in System.String:
                If stat.Arguments(1).GetRightmostOperand(Nothing).Symbol.IsFixedString() Then
                    TranslateHelpers.AppendValueSuffix(Args(1))
                End If

                txtCommand = OutputCode.FormatCode("§1 = §h.FileLineInput(§0);", Args)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "get", "put"

                Dim arg As VBArgument = stat.Arguments(0)
                Dim command As String = "(§0, ref §1);"

                Dim file As String = ConvertExpressionCS(arg.Operands(0), ArgumentKind.Scalar, Nothing, "")
                Dim buffer As String = ConvertExpressionCS(arg.Operands(1), ArgumentKind.Scalar, Nothing, "")
                Dim pos As String = ""

                ' Generate a 'Get' statement with an explicit file position:
                If arg.Operands.Count = 3 Then

                    pos = ConvertExpressionCS(arg.Operands(2), ArgumentKind.Scalar, Nothing, "")
                    command = "(§0, ref §1, §2);"
                End If

                ' Output by value if it is a "Put" statement:
                If keyword = "put" Then command = command.Replace(" ref", "")

                ' A fixed-length string buffer is passed as the wrapper object, so ".Value" is
                ' removed.
                If arg.Operands.Count >= 2 AndAlso arg.Operands(1).GetRightmostOperand(Nothing).Symbol.IsFixedString() Then

                    ' Pass the fixed-length string itself rather than its value:
                    buffer = buffer.Replace(".Value", "")
                Else

                    ' Remove possible conversion to Double for date values:
                    buffer = Regex.Replace(buffer, "\b" & TranslateHelpers.VB6HelpersClassName & "\.DateToDouble\((?<var>.+?)\)", "${var}", RegexOptions.IgnoreCase)
                End If

                Dim arrType As String = ""

                ' Ouput an 'Array', an "UDT" or an 'Enum' if necessary:
                If keyword = "get" Then

                    Dim bufferArg As VBArgument = arg.Operands(1).GetRightmostOperand(Nothing)

                    If bufferArg.IsArray(Nothing) Then

                        ' Output if the buffer is an array:
                        arrType = "Array"
                    ElseIf bufferArg.Symbol.EvalTypeSymbol(ProjectItem).Kind = SymbolKind.Type Then

                        ' The buffer is a UDT:
                        arrType = "UDT"

                    ElseIf bufferArg.Symbol.TypeSymbol.Kind = SymbolKind.Enum Then

                        ' Output by value if it is a "Get" statement with enum parameter:
                        command = command.Replace("ref ", "")
                        arrType = "Enum"

                    ElseIf bufferArg.Symbol.FixedStringSize.Length > 0 AndAlso bufferArg.Symbol.TestModifiers(SymbolModifiers.UseSystemString) Then

                        ' Output by value if it is a "Get" statement with fixed-length buffer:
                        command = command.Replace("ref ", "")
                        arrType = "FixedString"
                    End If
                End If

                ' Generate a "FileGetArray(0,ref buffer,pos)" statement:
                txtCommand = OutputCode.FormatCode("§h.File§0§1", Functions.ProperCase(keyword), arrType) &
                             OutputCode.FormatCode(command, {file, buffer, pos})

                ' Fix the assignment:
                If arrType = "Enum" Then txtCommand = OutputCode.FormatCode("§0 = §1", buffer, txtCommand)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "width"

                txtCommand = ConvertFormatExpressions("§h.FileWidth({all}); ", stat, ArgumentKind.Scalar)

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "erase"
                For Each arg As VBArgument In stat.Arguments
                    Dim eraseStatement As String = IIf(arg.Symbol.IsStaticArray(), "ClearArray", "Erase")
                    txtCommand &= OutputCode.FormatCode("§h.§0(ref §1);", eraseStatement, ConvertExpressionCS(arg, ArgumentKind.Scalar, Nothing, ""))

                    If arg.Symbol.Kind = SymbolKind.Parameter Then

                        AppendWarning(VB6WarningID.ArrayParameterMustBeRedimmed, arg.Symbol.Name)
                    End If
                Next arg

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)

            Case "load", "unload"

                Dim arg As VBArgument = stat.Arguments(0)
                txtCommand = ConvertExpressionCS(arg, ArgumentKind.Object, Nothing, "")
                Dim loadSymbol As VBSymbol = arg.GetRightmostOperand(Nothing).Symbol

                ' Generate the code to load or unload a control array:
                If loadSymbol.IsControlArray() Then
                    Dim openBracketIndex As Integer = ParseHelpers.FindLastCharIndex(txtCommand, "["c)
                    Dim closedBracketIndex As Integer = ParseHelpers.FindLastCharIndex(txtCommand, "]"c)
                    ' Turns "Ctl[3]" into "Ctl.Load(3);". This relies on the closing bracket being
                    ' the last character of the converted text.
                    txtCommand = OutputCode.FormatCode("§0.§1(§2);", txtCommand.Substring(0, openBracketIndex), Functions.ProperCase(keyword), txtCommand.Substring(openBracketIndex + 1, txtCommand.Length - openBracketIndex - 2))

                ElseIf keyword = "load" Then

                    ' Load passes the variable by reference only when the text can be passed by
                    ' reference and the symbol is not a function, property, WithEvents, auto-new
                    ' or auto-property target.
                    If Converter.CanBePassedByReference(txtCommand) AndAlso Not loadSymbol.IsFunctionOrProperty() AndAlso
                       Not loadSymbol.TestModifiers(SymbolModifiers.WithEvents) AndAlso
                       (Not loadSymbol.TestModifiers(SymbolModifiers.AsNew) OrElse Not loadSymbol.GetBooleanPragma("autonew", False)) AndAlso
                       Not loadSymbol.GetBooleanPragma("autoproperty", False) Then

                        txtCommand = OutputCode.FormatCode("§h.Load(ref §0);", txtCommand)

                    ElseIf txtCommand.EndsWith(".DefInstance") OrElse txtCommand = "this" Then

                        txtCommand = OutputCode.FormatCode("§h.LoadForm(§0);", txtCommand)

                    Else
                        ' Otherwise the loaded form is assigned back to the expression.
                        txtCommand = OutputCode.FormatCode("§0 = §h.LoadForm(§0);", txtCommand)
                    End If

                ElseIf keyword = "unload" Then

                    txtCommand = OutputCode.FormatCode("§h.Unload(§0);", txtCommand)
                End If

                ' Replace possible "Err.Raise" statements by a #pragma warning or adds the missing #pragma ignore:
                CheckIgnoreError(txtCommand)
            Case Else

                ' Emit the statement as it is:
                txtCommand = codeText
        End Select

        '------------------------------------------------------------------------------------------
        ' Update the state variables for unreachable code processing.
        '------------------------------------------------------------------------------------------
        Select Case keyword

            ' Single-line Ifs are counted so that one closing brace per If can be emitted at the
            ' end of the physical line.
            Case "if§"
                InsideSingleLineIf = True
                PendingSingleLineIfs += 1

            ' Jumps and exits make every following statement unreachable until a block end or a
            ' referenced label.
            Case "goto", "return", "resume", "exit sub", "exit function", "exit property",
                 "exit for", "exit do"

                If Not InsideUnreachableCode Then
                    StartOfUnreachableCode = True
                End If

            Case "", "rem", "pragma§", "excluded§", "remarked§", "ignored§"

            Case "label§"

                Dim labelName As String = stat.GetLabelName()
                Dim ProcInfo As VBProcedure = ProjectItem.GetProcInfo(Symbol2)

                ' A referenced label can be reached by a jump, so the code is reachable again. An
                ' unreferenced label following a jump stays unreachable.
                If ProcInfo.GetLabelInfo(labelName).IsReferenced Then
                    StartOfUnreachableCode = False
                    InsideUnreachableCode = False
                Else
                    If StartOfUnreachableCode Then InsideUnreachableCode = True
                End If

            Case "elseif", "else", "end if", "case", "case else", "end select", "next", "loop", "loop while", "loop until",
                 "wend", "end with"

                ' AndAlso binds tighter than OrElse, so this reads "StartOfUnreachableCode OrElse
                ' (InsideUnreachableCode AndAlso depth >= count)". Unreachable code therefore ends
                ' only when a block or branch at or above the level where it began is closed or
                ' switched, not when a nested block closes.
                If StartOfUnreachableCode OrElse InsideUnreachableCode AndAlso UnreachableCodeStackDepth >= ProjectItem.CodeBlockStack.Count Then
                    ' The code after the end of a block or a branch is reachable again:
                    StartOfUnreachableCode = False
                    InsideUnreachableCode = False
                End If

            Case "end sub", "end function", "end property"

                StartOfUnreachableCode = False
                InsideUnreachableCode = False

            Case "let", "let§", "set"

                ' An assignment turned into a return statement is an exit point, so the following
                ' code becomes unreachable.
                If Not InsideUnreachableCode AndAlso txtCommand IsNot Nothing AndAlso txtCommand.TrimStart().StartsWith("return ") Then
                    StartOfUnreachableCode = True

                ElseIf StartOfUnreachableCode AndAlso Not InsideUnreachableCode Then

                    InsideUnreachableCode = True
                End If

            Case Else

                ' Any other statement after an exit point is unreachable:
                If StartOfUnreachableCode AndAlso Not InsideUnreachableCode Then InsideUnreachableCode = True
        End Select

        ' Replace the calls to library methods:
        txtCommand = TranslateHelpersCS.ReplaceLibraryMethodsCS(Symbol2, txtCommand)

        '------------------------------------------------------------------------------------------
        ' Update the error list.
        '------------------------------------------------------------------------------------------
        ' Some code wrappers are expected to be present in the generated code:
        While NeedGetDefaultMember.Count > 0

            Dim varName As String = NeedGetDefaultMember(0)
            If txtCommand IsNot Nothing AndAlso Not txtCommand.Contains(TranslateHelpers.WrapGetDefaultMember(varName)) Then
                AppendWarning(VB6WarningID.ShouldUseGetDefaultMember, varName)
            End If

            ' Removes every occurrence of the name, so each name is checked only once per
            ' statement.
            Do
                NeedGetDefaultMember.Remove(varName)
            Loop While NeedGetDefaultMember.IndexOf(varName) >= 0
        End While

        While NeedSetDefaultMember.Count > 0

            AppendWarning(VB6WarningID.ExpressionMayNotBeLeftOfAssignment, NeedSetDefaultMember(0))
            NeedSetDefaultMember.RemoveAt(0)
        End While

        '------------------------------------------------------------------------------------------
        ' Replace the text of the unreachable statement by a warning or ignore the statement.
        '------------------------------------------------------------------------------------------
        If InsideUnreachableCode Then

            Dim RemoveMode As MigrationMode = Symbol2.GetEnumPragma(Of MigrationMode)("removeunreachablecode", MigrationMode.Off)

            If StartOfUnreachableCode Then

                If RemoveMode = MigrationMode.Off Then

                    AppendWarning(VB6WarningID.UnreachableCode)
                Else

                    ' When unreachable code is removed or remarked, the warnings collected for the
                    ' first unreachable statement are discarded and replaced by one
                    ' RestoreUnreachableCode warning.
                    PendingWarnings.Length = 0
                    AppendWarning(VB6WarningID.RestoreUnreachableCode)
                End If

                StartOfUnreachableCode = False
                ' Records the block depth where unreachable code began. Block-closing keywords
                ' compare against it.
                UnreachableCodeStackDepth = ProjectItem.CodeBlockStack.Count
            End If

            If RemoveMode = MigrationMode.Remarks Then
                txtCommand = PrefixIgnoredCS(txtCommand, SingleLineStatement, True)
            ElseIf RemoveMode = MigrationMode.On Then
                ' With removal on, neither the text nor its delimiter is emitted.
                txtCommand = Nothing
                delimiter = Nothing
            End If
        End If

        '------------------------------------------------------------------------------------------
        ' Notify the code generator that a RemarkMethodBody block has been closed.
        '------------------------------------------------------------------------------------------
        If IsAnyOf(keyword, "end sub", "end function", "end property") Then RemarkMethodBody = False

        '------------------------------------------------------------------------------------------
        ' Append the code
        '------------------------------------------------------------------------------------------
        If Not InsideSingleLineIf AndAlso Array.IndexOf(DecrementIndentKeywords, keyword) >= 0 Then
            ' Indentation is reduced before emission, so closing lines sit at the outer level. A
            ' Select Case holds two levels (switch and case), so End Select removes both.
            CodeIndentLevel -= 1

            If keyword = "end select" Then CodeIndentLevel -= 1
        End If

        EmitPendingWarnings(txtCommand)
        EmitTemporaryVariablePreAssignmentsCS(keyword)

        If txtCommand IsNot Nothing Then
            If delimiter IsNot Nothing Then txtCommand &= delimiter
            If Not IgnoreNextStatement Then EmitCode(txtCommand)
            If Array.IndexOf(AppendBlankLineKeywords, keyword) >= 0 Then EmitCode("§n")
        End If

        EmitTemporaryVariablePostAssignmentsCS(keyword)

        ' At the end of a physical line, all braces opened by single-line Ifs on that line are
        ' closed, and the unreachable-code start is cleared.
        If InsideSingleLineIf AndAlso delimiter = vbCrLf Then

            If Not (txtCommand Is Nothing) AndAlso Not txtCommand.EndsWith(vbCrLf) Then EmitCode(vbCrLf)
            For j As Integer = 1 To PendingSingleLineIfs
                EmitCode("}§n")
            Next j

            StartOfUnreachableCode = False
            InsideSingleLineIf = False
            PendingSingleLineIfs = 0
        End If

        ' Indentation is increased after emission, so only the block body is indented.
        If Array.IndexOf(IncrementIndentKeywords, keyword) >= 0 Then
            CodeIndentLevel += 1

            If keyword = "select case" Then CodeIndentLevel += 1
        End If

        ' Note that the #pragma ignore specification expires after each statement:
        IgnoreNextStatement = False

        ' Emit the code returned when the block was closed:
        If Not String.IsNullOrEmpty(delimiter2) Then EmitCode(delimiter2)

        ' Reset the block remove mode on End Sub
        If IsAnyOf(keyword, "end sub", "end function", "end property", "end type", "end enum") Then
            CurrentBlockRemoveMode = MigrationMode.Off

        ElseIf IsAnyOf(keyword, "sub", "function", "property get", "property let", "property set") AndAlso
               ProjectItem.PeekSymbol().GetOption("RemarkMethodBody") Then

            RemarkMethodBody = True
        End If

        ' The code block stack is updated only after the code has been emitted. The
        ' unreachable-code checks and UnreachableCodeStackDepth above therefore see the block
        ' depth from before this statement.
        ProjectItem.UpdateCodeBlockStack(statements, statIndex, Symbol2, False)

        ' Update the remark output state:
        If Not String.IsNullOrEmpty(txtCommand) AndAlso OutputMode <> MigrationMode.On AndAlso OutputModeScope > 0 Then
            OutputModeScope -= 1
            If OutputModeScope = 0 Then OutputMode = MigrationMode.On
        End If

        LastReplaceStatementText = Nothing
    End Sub

End Class
