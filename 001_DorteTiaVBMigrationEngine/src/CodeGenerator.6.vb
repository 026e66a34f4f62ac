' Generates C# text from parsed VB6 statements: On...GoTo/GoSub dispatch switches, DllImport
' extern declarations with their overloads and callback wrappers, event handler wiring, Err.Raise
' throw statements, a test of whether a Select Case can become a switch, and #define/#undef
' directives for conditional compilation. Every routine reads the current ProjectItem's statements
' and symbols. ConvertOnGosubCS shares OnGotoCount and MethodEpilogueCode with the rest of the
' generator. In GenerateDefineDirectivesCS, translating each #If/#ElseIf expression through
' GetGenerateCompilationConstantCS fills GeneratedCompilationConstants, which is then emitted and
' cleared out of CompilerConstants.
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.Internal
Imports System.Text.RegularExpressions

Partial Public Class CodeGenerator

#Region "Variables"

#End Region

#Region "Routines"

   ''' <summary>
   ''' Translates On + GoTo/GoSub statement into a series of case statements inside a switch statement.
   ''' </summary>
   ''' <param name="pushRequired">Indicates that the corresponding label has to be marked 
   ''' with a push and a return statement must be inserted.</param>
   Public Function ConvertOnGosubCS(ByRef statIndex As Integer, pushRequired As Boolean) As String

      ' Arguments(0) is the selector expression; Arguments(1) onward are the jump targets in
      ' source order.
      With ProjectItem.Statements(statIndex)

         ' The kind word goes into the generated label and temporary variable names, so GoTo and
         ' GoSub dispatch blocks are told apart in the output.
         Dim gosubType As String = IIf(pushRequired, "gosub", "goto")
         Dim valueText As String = ConvertExpressionCS(.Arguments(0), ArgumentKind.Value)

         ' The counter grows once per On statement, which keeps names unique; for example, the
         ' third such statement as GoSub yields a label ending in "OngosubTarget_3".
         OnGotoCount += 1

         ' Generate a unique label name and insert it at the current position:
         Dim labelName As String = FormatString("§0On§1Target_§2",
            LabelPrefix, gosubType, OnGotoCount)

         Dim defaultLabel As String = Nothing
         ' ConvertGosubCS returns the code that replaces the statement in place and fills
         ' defaultLabel by reference; the default branch below jumps to that label.
         Dim condCode As String = ConvertGosubCS(statIndex, labelName, pushRequired, defaultLabel)

         Dim code As New Text.StringBuilder
         ' The dispatch block starts with the generated label so that the in-place code can jump
         ' to it, even though the block itself ends up in the method epilogue.
         AppendCode(code, "§0:§n", labelName)

         Dim typeSymbol As VBSymbol = .Arguments(0).Symbol
         ' Only a Byte, Integer or Long variable or constant is used directly as the switch
         ' selector; any other selector, such as a Double or a call, is first stored once in an
         ' int temporary through the helper class's CInt.
         If Not (typeSymbol.IsVariableOrConstant(True) AndAlso
            typeSymbol.TypeName.IsAnyOf("Byte", "Integer", "Long")) Then
            ' Argument is not of type Byte, Integer or Long:
            Dim valueVarName As String = FormatString("_On§0Value§1", gosubType, OnGotoCount)
            AppendCode(code, "int §0 = §1.CInt(§2);§n",
               valueVarName, VB6HelpersClassName, valueText)
            valueText = valueVarName
         End If

         AppendCode(code, "switch (§0)§n{§n", valueText)

         ' Add case statements:
         '
         For i As Integer = 1 To .Arguments.Count - 1
            ' Case numbers are 1-based positions in the target list: "On x GoTo A, B" gives "case
            ' 1: goto <prefix>A;" and "case 2: goto <prefix>B;".
            AppendCode(code, "§tcase §0: goto §1§2; §n", i, LabelPrefix, .Arguments(i).Symbol.Name)
         Next

         ' Add default case statement:
         '
         AppendCode(code, "§tdefault:§n§t§tif (§0 >= 0 && §0 <= 255)§n§t§t§tgoto §1;§n",
            valueText, defaultLabel)

         ' Throw an error for values out of range:
         '
         AppendCode(code, "§t§t§0§n",
            ConvertErrRaiseCS(GetType(ArgumentException), 5))

         ' This brace closes the switch. A selector from 0 to 255 without a case, that is 0 or
         ' above the target count, goes to defaultLabel; a value below 0 or above 255 reaches the
         ' throw with error 5.
         AppendCode(code, "}§n§n")

         ' Collect code for emission at the end of the method:
         '
         MethodEpilogueCode &= code.ToString()

         ' Only the in-place code is returned; the dispatch text waits in MethodEpilogueCode,
         ' which collects the blocks of every On statement in the method.
         Return condCode
      End With

   End Function

   ''' <summary>
   ''' Parses the original Declare line with a regex for scope, library and alias, and emits
   ''' [DllImport] static extern signatures. It emits a single declaration when there are no As Any
   ''' parameters, then one per recorded overload, skipping signatures already emitted and
   ''' optionally adding a wrapper that keeps callback delegates alive.
   ''' </summary>
   Private Function GenerateDeclareCS(statement As VBStatement) As String

      Dim code As String
      Dim attributeText As String

      Dim symbol As VBSymbol = statement.Symbols(0)
      ' The declared name comes from symbol.Value and is used only for the runtime-prefix warning
      ' check below.
      Dim name As String = symbol.Value.ToString()
      Dim origDeclareLine As String = statement.CodeTextSingleLine

      ' Get alias name from comment, from symbol.Value or from symbol.AliasName:
      Dim aliasName As String
      Dim missingAlias As String = Nothing
      ' GetAliasName either returns an alias or reports by reference the alias that is needed; the
      ' chain below raises at most one warning.
      aliasName = symbol.GetAliasName(missingAlias)
      If Not String.IsNullOrEmpty(aliasName) Then
         AppendWarning(VB6WarningID.ExtractedAliasFromComment, symbol.Name, aliasName)
      ElseIf Not String.IsNullOrEmpty(missingAlias) Then
         AppendWarning(VB6WarningID.AliasMustBeProvided, symbol.Name, missingAlias)
      ElseIf name.StartsWithAnyOf("MSVBVM60", "MSVBVM50") Then
         AppendWarning(VB6WarningID.UseVBHelpersClassInstead)
      End If

      ' The regex drops any type suffix character from the name and captures the quoted library
      ' lazily. For example, Private Declare Function GetTickCount& Lib "kernel32" () gives scope
      ' Private, name GetTickCount and lib kernel32.
      Dim declareMatch As Match = Regex.Match(origDeclareLine,
         "\b(?<scope>Public|Private|Friend)?\s*" &
         "Declare\s+(Sub|Function)\s+" &
         "(?<name>\w+)[%&!#@$]?\s+Lib\s+""(?<lib>.+?)"".+?" &
         "(\bAlias\s+""(?<alias>\w+?)"")?",
         RegexOptions.IgnoreCase)

      Dim entryPoint As String = ""
      ' When the alias group captured text, EntryPoint lets the C# method name differ from the
      ' exported DLL name.
      If declareMatch.Groups("alias").Success Then
         entryPoint = FormatCode(", EntryPoint=""§0""", declareMatch.Groups("alias").Value)
      End If

      attributeText = FormatCode("[§0DllImport(""§1""§2)]§n",
                             SimplifyNamespace("System.Runtime.InteropServices"),
                             declareMatch.Groups("lib").Value, entryPoint)

      ' Scope:
      '
      Dim strScope As String = ConvertScopeTextCS(declareMatch.Groups("scope").Value)
      If strScope.Length = 0 Then
         ' If Scope not specified set it to 'public', else externally-linked methods 
         ' cannot be used from outside of the class.
         strScope = "public"
      End If
      ' For example, Friend becomes "internal static extern " and no scope becomes "public static
      ' extern ".
      strScope &= " static extern "

      Dim overloadSymbol As VBSymbol

      ' Declarations without "As Any" parameters are emitted as they are:
      code = ""
      ' An As Any parameter has no single C# type, so such declarations get only the overload
      ' signatures below and code stays empty here.
      If Not symbol.HasAsAnyParameters() Then
         code = attributeText & FormatCode("§0(§1);§n",
                                           ConvertSymbolCS(symbol, strScope, False),
                                           ConvertSymbolList(symbol.Parameters, Nothing))
      End If

      Dim mode As MigrationMode = MigrationMode.Off
      ' GetUnusedMemberWarning sets mode by reference; any mode except Off replaces everything
      ' built so far with the original line marked as ignored.
      GetUnusedMemberWarning(symbol, "", True, mode)
      If mode <> MigrationMode.Off Then
         Return PrefixIgnored(origDeclareLine, True, False)
      End If

      ' Emit one declaration for each overload:
      Dim overloadKey As String = symbol.Name.ToLower()
      ' Overloads are keyed by the lowercased name, so lookups ignore VB's case differences.
      If ProjectItem.DeclareOverloads.ContainsKey(overloadKey) Then
         Dim vsDeclareOverload As String
         Dim fullMethodSign As String
         Dim methodImplementation As String
         For Each overloadSymbol In ProjectItem.DeclareOverloads(overloadKey)
            ' Each overload keeps the declared symbol's name and scope but takes the overload's
            ' own parameter list.
            vsDeclareOverload = FormatCode("§0(§1)",
                                           ConvertSymbolCS(symbol, strScope, False),
                                           ConvertSymbolList(overloadSymbol.Parameters, Nothing))
            ' Fixed-length string types, with or without a numeric suffix such as
            ' VB6FixedString_20, become plain string in the signature.
            vsDeclareOverload = Regex.Replace(vsDeclareOverload, "\bVB6FixedString(_\d+)?\b", "string")
            fullMethodSign = FormatCode("§0;§n", vsDeclareOverload)

            ' Skip methods that have already been emitted:
            If code.Contains(fullMethodSign) Then Continue For

            ' Reset for each overload so that a wrapper body never carries over to the next
            ' signature.
            methodImplementation = ""
            If overloadSymbol.TestModifiers(SymbolModifiers.HasCallbackParameters) _
               AndAlso symbol.GetBooleanPragma("wrapdeclarewithcallbacks", False) Then

               ' The wrapper has the public signature with "extern " removed, followed by an
               ' opening brace for the body built below.
               methodImplementation = FormatCode(
                  "§n// This wrapper method ensures that delegate values are kept alive between calls.§n§0§n{§n",
                  vsDeclareOverload.Replace("extern ", ""))

               ' Find all delegates that need to be stored in the KeepAliveObjects collection:
               '
               Dim additionalParam As String = ""
               Dim paramSymbol As VBSymbol
               For Each paramSymbol In overloadSymbol.Parameters
                  ' Every parameter name is collected, comma-separated, for the forwarding call,
                  ' e.g. "hWnd, lpEnumFunc".
                  additionalParam &= IIf(additionalParam.Length > 0, ", ", "") & paramSymbol.Name
                  ' Only parameters whose type is one of the project's delegate types are added to
                  ' KeepAliveObjects.
                  If ProjectItem.DelegateMethods.Contains(paramSymbol.TypeSymbol) Then
                     methodImplementation &= FormatCode("§t§h.KeepAliveObjects.Add(§0);§n", paramSymbol.Name)
                  End If
               Next

               ' The wrapper forwards to Name_Private and prefixes "return " only when the
               ' overload is a Function.
               methodImplementation &= FormatCode("§t§0§1_Private(§2);§n}§n§n",
                  IIf(overloadSymbol.Kind = SymbolKind.Function, "return ", ""),
                  overloadSymbol.Name, additionalParam)
               ' The extern itself is renamed and made private, e.g. "public static extern int
               ' EnumWindows(...)" becomes "private static extern int EnumWindows_Private(...)",
               ' so callers reach it only through the wrapper.
               fullMethodSign = Regex.Replace(fullMethodSign, "\b" & symbol.Name & "\b", symbol.Name & "_Private")
               fullMethodSign = Regex.Replace(fullMethodSign, "\b(public|internal|private)\b", "private")

               ' Add EntryPoint clause if not already present:
               If Not Regex.IsMatch(attributeText, "\bEntryPoint=") Then
                  ' Because the extern was renamed, the DLL export name has to be given
                  ' explicitly; this change to attributeText also applies to later overloads in
                  ' the loop.
                  attributeText = attributeText.Replace(")]", ", EntryPoint=""" & overloadSymbol.Name & """)]")
               End If
            End If  ' overloadSymbol.TestModifiers(HasCallbackParameters)

            ' Order in the output: attribute line, signature, then the wrapper if one was built.
            code &= attributeText & fullMethodSign & methodImplementation
         Next
      End If
      ' Color parameters in every emitted signature are passed as int.
      code = code.Replace("System.Drawing.Color", "int")

      Return code

   End Function

   ''' <summary>
   ''' Scans the item's Subs whose names start with the symbol name plus "_", case-insensitively;
   ''' the underscore stops "Command1" from matching "Command10_Click". FindEventSourceName confirms
   ''' each candidate and supplies the event name used as the dictionary key.
   ''' </summary>
   Private Function GetEventHandlers(symbol As VBSymbol) As StringDictionary(Of VBSymbol)

      ' Find all event handlers for the specified control or class:
      '
      Dim handlers As StringDictionary(Of VBSymbol) = New StringDictionary(Of VBSymbol)
      Dim checkName As String = (symbol.Name & "_").ToLower()

      Dim eventSource As String
      For Each method As VBSymbol In ProjectItem.Symbol.Symbols
         If method.Kind = SymbolKind.Sub AndAlso
            method.Name.ToLower().StartsWith(checkName) Then

            Dim eventName As String = Nothing
            eventSource = ProjectItem.FindEventSourceName(method, eventName, False)
            If eventSource IsNot Nothing Then
               handlers.Add(eventName, method)
            End If
         End If
      Next

      Return handlers

   End Function

   Private Function GetEventHandlersInitializationCS(symbolName As String, symbol As VBSymbol) As String

      Dim result As New Text.StringBuilder
      Dim eventName As String

      ' The event's type symbol decides how each VB event name is translated to its .NET event
      ' name.
      Dim typeSymbol As VBSymbol = symbol.EvalTypeSymbol(ProjectItem)

      ' Append event handler initialization statements for all events:
      '
      For Each keyValue As KeyValuePair(Of String, VBSymbol) In GetEventHandlers(symbol)
         eventName = typeSymbol.TranslateEvent(keyValue.Key, True)
         ' Emits one "target.Event += Handler;" line per handler, indented three tabs.
         AppendCode(result, "§t§t§t§0.§1 += §2;§n",
            symbolName, eventName, keyValue.Value.NetName)
      Next

      Return result.ToString()

   End Function

   Private Function ConvertScopeTextCS(text As String) As String
      ' For example, "Friend" gives "internal" and "Private" gives "private"; empty input stays
      ' empty, which callers treat as no scope.
      Return text.ToLower().Replace("friend", "internal")
   End Function

   Private Function GetStaticKeywordCS() As String

      ' Only members of a module item get the "static " modifier; class and form members get an
      ' empty string.
      If ProjectItem.Kind = ProjectItemKind.Module Then
         Return "static "
      Else
         Return ""
      End If

   End Function

   ''' <summary>
   ''' For example, (ArgumentException, 5) produces "throw VB6Error.GetException(new
   ''' System.ArgumentException(), 5);", with the namespace passed through SimplifyNamespace; a
   ''' description becomes an extra quoted argument.
   ''' </summary>
   Private Function ConvertErrRaiseCS(exceptionType As Type, errNumber As Integer, Optional description As String = "") As String
      If description.Length > 0 Then description = ", """ & description & """"
      Return FormatCode("throw VB6Error.GetException(new §0§1(), §2§3);",
         SimplifyNamespace(exceptionType.Namespace), exceptionType.Name, errNumber, description)
   End Function

   ''' <summary>
   ''' Same as the overload above but without an exception object, so only the error number and
   ''' optional description are passed.
   ''' </summary>
   Private Function ConvertErrRaiseCS(errNumber As Integer, Optional description As String = "") As String
      If description.Length > 0 Then description = ", """ & description & """"
      Return FormatCode("throw VB6Error.GetException(§0§1);", errNumber, description)
   End Function

   Private Function SelectCaseRequiresIfBlockCS(startIndex As Integer) As Boolean

      ' An If block is required if the tested expression or any Case clause
      ' can't be rendered as a case label of a switch statement.

      Dim selectCaseDepth As Integer = 0
      Dim requiresIfBlock As Boolean = False

      Dim statements As List(Of VBStatement) = ProjectItem.Statements
      Dim comparand As VBArgument = statements(startIndex).Arguments(0)
      Dim typeSymbol As VBSymbol

      ' The tested expression must be a variable, constant or literal of a type
      ' that a switch statement supports:

      If Not (comparand.Symbol.IsVariableComponentOrParameter(False) OrElse
              comparand.Symbol.IsKindOf(SymbolKind.Const, SymbolKind.Literal)) Then
         ' A comparand such as a call or an arithmetic expression cannot be a switch selector.
         Return True
      Else
         typeSymbol = comparand.GetTypeSymbol(ProjectItem)
         ' Any comparand whose C# type is not bool, short, int or string, and is not an enum,
         ' forces an If block.
         Dim typeName As String = ConvertSymbolTypeCS(typeSymbol, True, False, False, True)
         If Not (typeName.IsAnyOf("bool", "short", "int", "string") OrElse
            typeSymbol.Kind = SymbolKind.Enum) Then
            Return True
         End If
      End If

      ' The scan starts at the Select Case itself, so depth becomes 1 at once. Nested Select
      ' blocks raise the depth, which hides their Case clauses, and the loop ends at the matching
      ' End Select.
      For i As Integer = startIndex To statements.Count
         Dim stat As VBStatement = statements(i)

         If stat.Keyword = "select case" Then
            selectCaseDepth += 1

         ElseIf stat.Keyword = "end select" Then
            selectCaseDepth -= 1
            If selectCaseDepth = 0 Then Exit For

         ElseIf selectCaseDepth = 1 AndAlso stat.Keyword = "case" Then
            ' Check each expression in the Case clause: only literals and constants
            ' can be used as case labels.
            Dim tokens() As String = stat.GetTokens(False)
            ' Index 0 is the Case keyword, so tokens are walked from 1, in step with the clause's
            ' arguments.
            Dim tokenIndex As Integer = 1
            For Each arg As VBArgument In stat.Arguments
               If EqualStrings(tokens(tokenIndex), "Is") Then
                  tokenIndex += 1
                  ' "Is" followed by any relational operator other than "=" has no switch-label
                  ' form.
                  If tokens(tokenIndex).IsAnyOf("<>", "<", "<=", ">", ">=") Then
                     ' Not an equality comparison, e.g.
                     ' Select Case ComboBox1.Text
                     '    Case Is <> "1"
                     '       Label1.Text = "one"
                     ' End Select
                     Return True

                  ElseIf tokens(tokenIndex).IsAnyOf("=") Then
                     ' "Is = x" is an equality test, so the "=" token is skipped and the clause is
                     ' checked like a plain value.
                     tokenIndex += 1
                  End If
               End If

               ' A variable or computed expression in a Case clause cannot be a constant case
               ' label.
               Select Case arg.Symbol.Kind
                  Case SymbolKind.Literal, SymbolKind.Const, SymbolKind.EnumItem
                     ' OK

                  Case Else
                     Return True
               End Select

               ' A range (x To y) requires an If block:
               tokenIndex = ParseHelpers.FindToken(tokens, tokenIndex, ",", "To", "")
               If EqualStrings(tokens(tokenIndex), "To") Then Return True
            Next
         End If
      Next

      ' Reached only when the comparand and every Case clause qualify; requiresIfBlock is still
      ' False here.
      Return requiresIfBlock

   End Function

#End Region

#Region "Conditional Compilation Constants / Statements"

   ''' <summary>
   ''' First emits a directive for each declared compilation constant, then translates every
   ''' #If/#ElseIf expression to generate the helper constants those expressions need, and then
   ''' emits directives for those constants as well.
   ''' </summary>
   Public Sub GenerateDefineDirectivesCS()

      Dim itemEmitted As Boolean
      Dim text As String
      Dim definePrefix As String

      Dim value As String
      Dim origValue As String

      Dim symbol As VBSymbol
      Dim compilerDirective As VBStatement
      Dim stat As String
      Dim newStat As String

      ' Emit #define / #undef directives for compilation constants
      ' (built-in constants are skipped if they aren't referenced):
      For Each symbol In ProjectItem.CompilerConstants
         If symbol.Name.IsAnyOf("WIN16", "WIN32", "VBC_VER") AndAlso
            symbol.ReferencingSymbols Is Nothing Then
            Continue For
         End If

         origValue = symbol.Value.ToString()
         ' The value is evaluated as a boolean; a result equal to 0 or False gives #undef and
         ' anything else gives #define. For example, "#Const DEBUGMODE = 0" emits "#undef
         ' DEBUGMODE" padded to 50 columns, then "// original value: 0".
         value = VBArgument.EvaluateAndRender(origValue, ProjectItem,
                                              ArgumentKind.HintBoolean)
         definePrefix = IIf(CompilationConstantsAreEqualCS(value, "0"),
                            "#undef", "#define")
         text = FormatCode("§0 §1", definePrefix, symbol.Name)

         EmitCode("§0// original value: §1§n",
                  text.PadRight(50), symbol.Value)
         itemEmitted = True
      Next

      ' Translate the expressions in #If/#ElseIf directives, so that
      ' the constants they need are generated.
      For Each compilerDirective In ProjectItem.Statements
         If compilerDirective.Keyword.IsAnyOf("#if", "#elseif") Then
            ' The trailing "Then" is removed before translation; the translated text is not used
            ' here, because only generating the constants matters.
            stat = Regex.Replace(compilerDirective.ArgumentText, "\s+Then$", "", RegexOptions.IgnoreCase).Trim()
            newStat = TranslateCompilerExpressionCS(stat, False)
         End If
      Next

      If GeneratedCompilationConstants.Count > 0 Then
         EmitCode("§n// IMPORTANT: if preceding #define/#undef statements are modified then ensure that following statements are changed accordingly§n")
      End If

      ' Emit #define / #undef directives for generated compilation constants:
      For Each entry As KeyValuePair(Of String, String) In GeneratedCompilationConstants
         ' Each entry maps the original expression text (key) to the generated constant name
         ' (value); the expression is evaluated to choose #define or #undef.
         origValue = entry.Key
         value = VBArgument.EvaluateAndRender(origValue, ProjectItem,
                                              ArgumentKind.HintBoolean)
         definePrefix = IIf(CompilationConstantsAreEqualCS(value, "0"),
                            "#undef", "#define")
         text = FormatCode("§0 §1", definePrefix, entry.Value)

         EmitCode("§0// original value: §1§n",
                  text.PadRight(50), entry.Key)
         itemEmitted = True
      Next

      ' The range is taken from the end of CompilerConstants, so this relies on the generated
      ' constants having been appended there during translation.
      ProjectItem.CompilerConstants.RemoveRange(ProjectItem.CompilerConstants.Count - GeneratedCompilationConstants.Count, GeneratedCompilationConstants.Count)

      ' A blank line separates the directives from the following code, but only when at least one
      ' directive was written.
      If itemEmitted Then EmitCode("§n")

   End Sub

   ''' <summary>
   ''' Translates VB6 compiler directives to the equivalent #define directives.
   ''' </summary>
   ''' <remarks>
   ''' This function understands the following syntax:
   '''    relational_op:    "=" | "&lt;&gt;" | "&lt;" | "&lt;=" | "&gt;" | "&gt;="
   '''    compiler_const:   identifier
   '''    other_const:      string_literal | numeric_literal
   '''    operand:          compiler_const | other_const
   '''    bool_operator:    "And" | "Or" | "Xor"
   '''    comp_expr:        [ "Not" ] ( operand relational_op operand |
   '''                      "(" comp_expr ")" | compexpr [ bool_operator comp_expr ] )
   '''    cond_expr:        "#If" | "#ElseIf" comp_expr [ "Then" ]
   '''    define_directive: "#Const" Ident "=" numeric_literal
   ''' </remarks>
   Private Function TranslateCompilerExpressionCS(text As String, Optional csharpSyntax As Boolean = False) As String

      ' Translation starts at level 0, the only level at which binary and unary results are
      ' parenthesized.
      Dim arg As VBArgument = VBArgument.Parse(text, ProjectItem, ArgumentKind.HintBoolean)
      Dim result As String = TranslateCompilerExpressionCS(arg, 0)

      ' Convert boolean "And", "Or" and "Not" operators:
      '
      If csharpSyntax Then
         ' With C# syntax, "WIN32 And Not DEBUG" becomes "WIN32 && !DEBUG"; the word-boundary
         ' patterns leave identifiers that only contain these words unchanged.
         result = Regex.Replace(result, "\band\b", "&&", RegexOptions.IgnoreCase)
         result = Regex.Replace(result, "\bor\b", "||", RegexOptions.IgnoreCase)
         result = Regex.Replace(result, "\bnot\s+", "!", RegexOptions.IgnoreCase)
      End If

      Return result

   End Function

   ''' <summary>
   ''' Recursive worker: level counts nesting depth, and each operator result is passed to
   ''' GetGenerateCompilationConstantCS together with a mnemonic when one can be built.
   ''' </summary>
   Private Function TranslateCompilerExpressionCS(arg As VBArgument, Optional level As Integer = 0) As String

      Dim name As String
      Dim text As String
      Dim parenthesize As Boolean
      Dim operand1 As VBSymbol
      Dim operand2 As VBSymbol
      Dim mnemonic As String

      With arg.Symbol
         name = .Name

         ' Compiler constants and literals are returned as they are:
         If .IsKindOf(SymbolKind.CompilerConst, SymbolKind.Literal) Then
            ' Leaves of the expression tree are emitted by name, with no evaluation.
            Return .Name
         End If

         ' "Not" applied to a literal is evaluated at once:
         '
         If arg.Symbol Is VBSymbol.LanguageOperators("not") AndAlso
            arg.Operands(0).Symbol.Kind = SymbolKind.Literal Then
            ' For example, "Not 0" evaluates to -1 and gives "true", while "Not -1" evaluates to 0
            ' and gives "false".
            text = FormatCode("§0 §1", name, arg.Operands(0).Symbol.Name)
            text = VBArgument.EvaluateAndRender(text, ProjectItem, ArgumentKind.HintBoolean)
            Return IIf(CompilationConstantsAreEqualCS(text, "0"), "false", "true")
         End If

         ' Parenthesized expression:
         '
         If arg.Symbol Is VBSymbol.LanguageOperators("(") Then
            ' The inner expression is translated one level deeper, so it is not parenthesized a
            ' second time.
            Return FormatCode("(§0)",
               TranslateCompilerExpressionCS(arg.Operands(0), level + 1))
         End If

         If .Kind = SymbolKind.BinaryOperator AndAlso
            arg.Operands(0).Symbol.Kind = SymbolKind.Literal AndAlso
            arg.Operands(1).Symbol.Kind = SymbolKind.Literal Then

            ' Both operands are literals: evaluate the expression now.
            text = FormatCode("§0 §1 §2", arg.Operands(0).Symbol.Name, name,
                             arg.Operands(1).Symbol.Name)
            text = VBArgument.EvaluateAndRender(text, ProjectItem, ArgumentKind.HintBoolean)

            ' For example, "1 > 2" evaluates to False and gives "false"; any other result gives
            ' "true".
            Return IIf(CompilationConstantsAreEqualCS(text, "false"), "false", "true")
         End If

         If .Kind = SymbolKind.BinaryOperator Then
            ' Binary operators:
            '
            operand1 = arg.Operands(0).Symbol
            operand2 = arg.Operands(1).Symbol

            mnemonic = Nothing
            If operand1.Kind = SymbolKind.CompilerConst AndAlso
               (operand2.Kind = SymbolKind.Literal OrElse operand2.Kind = SymbolKind.CompilerConst) Then
               text = FormatCode("§0 §1 §2", operand1.Name, name, operand2.Name)
               ' For example, "VER >= 6" gets the mnemonic "VER_GE_6" for its generated constant.
               mnemonic = GetMnemonicForOperatorCS(operand1.Name, .Name, operand2.Name)

            ElseIf operand1.Kind = SymbolKind.Literal AndAlso operand2.Kind = SymbolKind.CompilerConst Then
               text = FormatCode("§0 §1 §2", operand1.Name, name, operand2.Name)
               ' With a literal on the left, only = and <> get a mnemonic, e.g. "6 = VER" gives
               ' "6_EQ_VER"; other operators pass Nothing.
               If .Name.IsAnyOf("=", "<>") Then
                  mnemonic = GetMnemonicForOperatorCS(operand1.Name, .Name, operand2.Name)
               End If
            Else
               ' Translate both operands:
               '
               text = FormatCode("§0 §1 §2",
                                 TranslateCompilerExpressionCS(arg.Operands(0), level + 1),
                                 name,
                                 TranslateCompilerExpressionCS(arg.Operands(1), level + 1))
            End If

            ' Only the outermost operator is parenthesized; deeper results are not.
            parenthesize = (level = 0)
            ' The check runs on the translated text, so an operand that is already a generated
            ' constant name still counts as plain.
            If name.IsAnyOf("and", "or") AndAlso
               Not Regex.IsMatch(text, "(\+|\-|\*|\/|\\|=|<>|<|<=|>|>=|\bmod\b)",
               RegexOptions.IgnoreCase) Then
               ' "And" / "Or" between plain operands need no generated constant.
               parenthesize = False
            End If

            ' The mnemonic is Nothing for operands that were translated recursively and for
            ' unsupported operators.
            Return GetGenerateCompilationConstantCS(text, parenthesize, mnemonic)
         End If

         If .Kind = SymbolKind.UnaryOperator Then
            ' Unary operators:
            '
            operand1 = arg.Operands(0).Symbol
            text = FormatCode("§0 §1", name, operand1.Name)

            ' A unary operator is treated like a binary one: parenthesized only at level 0, and
            ' never for a plain "Not X".
            parenthesize = (level = 0)
            If name.IsAnyOf("not") AndAlso
               Not Regex.IsMatch(text, "(\+|\-|\*|\/|\\|=|<>|<|<=|>|>=|\bmod\b)",
               RegexOptions.IgnoreCase) Then
               parenthesize = False
            End If

            Return GetGenerateCompilationConstantCS(text, parenthesize, Nothing)
         End If

         If .Kind = SymbolKind.Function Then
            Dim funcText As String = Nothing
            If arg.Operands.Count = 0 Then
               funcText = name
            ElseIf arg.Operands.Count = 1 Then
               ' Each function argument is translated, then turned into a constant without
               ' parentheses; with more than one operand, only the first two are rendered.
               funcText = FormatCode("§0(§1)", name, GetGenerateCompilationConstantCS(TranslateCompilerExpressionCS(arg.Operands(0), level + 1), False, Nothing))
            Else
               funcText = FormatCode("§0(§1, §2)", name, GetGenerateCompilationConstantCS(TranslateCompilerExpressionCS(arg.Operands(0), level + 1), False, Nothing), GetGenerateCompilationConstantCS(TranslateCompilerExpressionCS(arg.Operands(1), level + 1), False, Nothing))
            End If
            Return GetGenerateCompilationConstantCS(funcText, level = 0, Nothing)
         End If

         ' Any other symbol kind gives an empty translation.
         Return ""
      End With

   End Function

   ''' <summary>
   ''' Maps False to 0 and True to -1 on both sides before comparing, so ("True", "-1") are equal
   ''' and ("False", "0") are equal.
   ''' </summary>
   Private Function CompilationConstantsAreEqualCS(value As String, value2 As String) As Boolean

      If EqualStrings(value, "False") Then value = "0"
      If EqualStrings(value, "True") Then value = "-1"
      If EqualStrings(value2, "False") Then value2 = "0"
      If EqualStrings(value2, "True") Then value2 = "-1"
      Return EqualStrings(value, value2)

   End Function

   ''' <summary>
   ''' Returns the mnemonic for the specified operator.
   ''' </summary>
   Private Function GetMnemonicForOperatorCS(operand1 As String, opName As String, Optional operand2 As String = Nothing) As String

      Dim mnemonic As String = Nothing

      ' Upper-casing lets word operators match whatever case the source used.
      Select Case opName.ToUpper()
         Case "="
            mnemonic = "EQ"
         Case "<>"
            mnemonic = "NE"
         Case "<"
            mnemonic = "LT"
         Case "<="
            mnemonic = "LE"
         Case ">"
            mnemonic = "GT"
         Case ">="
            mnemonic = "GE"
         Case "+"
            mnemonic = "PLUS"
         Case "-"
            ' "-" without a second operand is negation, so "-X" gives "NEG_X" while "A - B" gives
            ' "A_MINUS_B".
            mnemonic = IIf(operand2 IsNot Nothing, "MINUS", "NEG")
         Case "*"
            mnemonic = "MUL"
         Case "/", "\"
            mnemonic = "DIV"
         Case "AND", "OR", "XOR", "MOD", "NOT"
            ' Word operators use their own upper-case name, e.g. "A And B" gives "A_AND_B".
            mnemonic = opName.ToUpper()
      End Select

      ' ATTENTION:
      ' If an operator is not supported then return null
      ' so that the identifier name (and not its value) 
      ' will be generated for the result constant!
      If mnemonic Is Nothing Then Return Nothing

      If operand2 Is Nothing Then
         ' The unary form puts the mnemonic first, e.g. "NOT_DEBUG".
         Return FormatCode("§0_§1", mnemonic, operand1)
      Else
         Return FormatCode("§0_§1_§2", operand1, mnemonic, operand2)
      End If

   End Function

#End Region

End Class
