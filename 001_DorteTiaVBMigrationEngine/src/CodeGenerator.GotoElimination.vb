Imports System.Text

Imports System.Text.RegularExpressions

Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

#Region " Fields "

   ' used to create unique label names

   ' Collects warnings since these might be suppressed if a statement is eventually removed

   '<summary>
   ' Used to remove conditional blocks
   '</summary>

   '<summary>
   ' List of properties and methods that need to be wrapped into "XXX_GetDefaultMember1(_" calls
   '</summary>

   '<summary>
   ' List of labels that have been generated but not yet assigned MigrationModes. All labels on this
   ' list must be retroactively associated with MigrationMode.Off if the goto statement that 
   ' requires it is later removed.
   '</summary>

#End Region

   Public Function ConvertGosub(ByRef statIndex As Integer,
                                targetLabel As String, pushRequired As Boolean,
                                Optional ByRef returnLabel As String = Nothing) As String

      If TranslateHelpers.UseCSharp Then Return ConvertGosubCS(statIndex, targetLabel, pushRequired, returnLabel)

      Dim statement As VBStatement = ProjectItem.Statements(statIndex)
      Dim sb As New StringBuilder

      ' generate a unique return label name
      If pushRequired Then

         ' A "next" on the block stack means the GoSub sits inside a For loop.
         If ProjectItem.CodeBlockStack.Contains("next") Then
            AppendWarning(VB6WarningID.ForNextGosub)
         End If

         ReturnLabelCount += 1
         ' With prefix "p_" and a count of 3 this gives "p_ReturnLabel_3", while the stack
         ' receives the number 3, not the label text.
         returnLabel = OutputCode.FormatCode("§0§1§2", LabelPrefix, returnLabelName, ReturnLabelCount)

         ' push this label to the return stack
         OutputCode.AppendCode(sb, "§0.Push(§1): ", returnStackName, ReturnLabelCount)
      Else

         SkipLabelCount += 1
         returnLabel = OutputCode.FormatCode("§0§1§2", LabelPrefix, skipLabelName, SkipLabelCount)
      End If

      ' Registering the mode lets the label be suppressed together with the code that jumps to it.
      RegisterGeneratedLabel(returnLabel)

      ' translate to goto
      OutputCode.AppendCode(sb, "GoTo §0", targetLabel)

      ' A space delimiter means another statement follows on the same line. It is consumed here
      ' and statIndex advances ByRef, so the caller must not emit it again.
      If statement.Delimiter = " " Then
         statIndex += 1
         OutputCode.AppendCode(sb, " §0", ProjectItem.Statements(statIndex).Text.TrimEnd)
      End If

      ' The warning carries the return label, since it lands outside the single-line If.
      If InsideSingleLineIf AndAlso statement.Delimiter <> vbCrLf Then

         AppendWarning(VB6WarningID.GosubInsideSingleLineIf, returnLabel)
      End If

      AppendWarning(VB6WarningID.GosubFound)

      ' set new label at the end of the method
      OutputCode.AppendCode(sb, "§n§0:§n", returnLabel)

      Return sb.ToString
   End Function

   Public Function ConvertOnGosub(ByRef statIndex As Integer, pushRequired As Boolean) As String

      If TranslateHelpers.UseCSharp Then Return ConvertOnGosubCS(statIndex, pushRequired)

      Dim statement As VBStatement = ProjectItem.Statements(statIndex)
      Dim keyword As String = IIf(pushRequired, "gosub", "goto")
      Dim expression As String = ConvertExpression(statement.Arguments(0), ArgumentKind.Scalar, False)
      Dim targetGroupLabel As String
      Dim targetGosubLabel As String
      Dim returnLabel As String

      OnGotoCount += 1
      ' The keyword keeps GoTo and GoSub group labels apart. The third On…GoSub with prefix "p_"
      ' gives "p_OngosubTarget_3".
      targetGroupLabel = OutputCode.FormatString("§0On§1Target_§2", LabelPrefix, keyword, OnGotoCount)
      returnLabel = Nothing
      ' ConvertGosub fills returnLabel through ByRef. The Select below reuses it as the target for
      ' values 0 to 255 that match no Case.
      targetGosubLabel = ConvertGosub(statIndex, targetGroupLabel, pushRequired, returnLabel)

      ' create the group of target labels
      Dim sb As New StringBuilder

      ' add the select case here
      OutputCode.AppendCode(sb, "§0:§nSelect Case §1§n", targetGroupLabel, expression)

      ' add gotos for every line in the On...GoTo statement
      For index As Integer = 1 To statement.Arguments.Count - 1
         ' Arguments(0) is the selector expression, so Case n jumps to the n-th listed label.
         OutputCode.AppendCode(sb, "§tCase §0: GoTo §1§n", index, ConvertLabel(statement.Arguments(index).Symbol.Name))
      Next

      ' add else clause
      OutputCode.AppendCode(sb, "§tCase 0 To 255: GoTo §0§n", returnLabel)
      OutputCode.AppendCode(sb, "§tCase Else: Err.Raise(5)§n")
      OutputCode.AppendCode(sb, "End Select§n")

      ' The Select block is emitted after the method body, so its group label is reached only
      ' through the generated GoTo.
      MethodEpilogueCode &= sb.ToString

      Return targetGosubLabel
   End Function

   Private Sub RegisterGeneratedLabel(returnLabel As String)
      Dim mode As MigrationMode = MigrationMode.On

      If OutputMode = MigrationMode.Off OrElse CurrentBlockRemoveMode = MigrationMode.On Then
         mode = MigrationMode.Off

      ElseIf OutputMode = MigrationMode.Remarks OrElse CurrentBlockRemoveMode = MigrationMode.Remarks Then
         mode = MigrationMode.Remarks

      ElseIf StartOfUnreachableCode OrElse InsideUnreachableCode Then
         Select Case ProjectItem.PeekSymbol.GetEnumPragma("removeunreachablecode", MigrationMode.Off)
            Case MigrationMode.On
               mode = MigrationMode.Off
            Case MigrationMode.Remarks
               mode = MigrationMode.Remarks
         End Select
      End If

      GeneratedLabels.Add(returnLabel, mode)
   End Sub

   Private Function ConvertLabel(labelName As String) As String
      If TranslateHelpers.UseCSharp Then Return ConvertLabelCS(labelName)

      ' Target labels get the same prefix as generated labels.
      labelName = labelName.Replace("£", "_")
      Return TranslateHelpers.RenameIfReserved(LabelPrefix & labelName, True)
   End Function

   Private Function GenerateDeclare(statement As VBStatement) As String

      If TranslateHelpers.UseCSharp Then Return GenerateDeclareCS(statement)

      Dim symbol As VBSymbol = statement.Symbols(0)
      Dim libName As String = symbol.Value.ToString
      Dim aliasName As String
      Dim symbolExtern As String
      Dim paramIndex As Integer

      ' get the aliased name, if any
      aliasName = Nothing
      ' A renamed declare is reported ahead of a plain alias.
      Dim realName As String = symbol.GetAliasName(aliasName)

      If Not String.IsNullOrEmpty(realName) Then
         AppendWarning(VB6WarningID.RenamedDeclare, symbol.Name, realName)
      ElseIf Not String.IsNullOrEmpty(aliasName) Then
         AppendWarning(VB6WarningID.AliasedDeclare, symbol.Name, aliasName)
      ElseIf StartsWithAnyOf(libName, "MSVBVM60", "MSVBVM50") Then
         AppendWarning(VB6WarningID.RuntimeDeclare)
      End If

      ' search open parenthesis
      paramIndex = (statement.CodeText & "(").IndexOf("("c)

      ' lose the last type character when you translate to procedural code
      symbolExtern = TranslateHelpers.DropLineContinuationChars(statement.CodeText.Substring(0, paramIndex))
      ' Strips type-suffix characters, but only those with no double quote earlier on the line, so
      ' characters inside the Lib and Alias strings survive. "Declare Function GetTickCount& Lib
      ' ""kernel32""" becomes "Declare Function GetTickCount Lib ""kernel32""".
      symbolExtern = Regex.Replace(symbolExtern, "(?<!"".*)[%&!#$@]", "")

      Dim returnType As String = ""

      ' varType for functions only
      If symbol.IsFunction Then
         returnType = " As " & ConvertSymbolType(symbol, False, False, False)
      End If

      Dim extern As String = ""

      ' As Any parameters have no .NET type, so the original text is kept as ignored code.
      If Not symbol.HasAsAnyParameters Then

         ' convert parameters only when there are no As Any parameters
         extern = OutputCode.FormatCode("§0(§1)§2§n", symbolExtern,
                                        ConvertSymbolList(symbol.Parameters, Nothing), returnType)

      Else
         ' attach original code
         extern = PrefixIgnored(OutputCode.FormatCode("§0§n", statement.CodeTextSingleLine), True, False)
      End If

      ' check for unused variables and so forth
      Dim addWarnings As MigrationMode = MigrationMode.Off
      GetUnusedMemberWarning(symbol, "", True, addWarnings)

      ' Unused declares are commented out, and no overloads are generated for them.
      If addWarnings <> MigrationMode.Off Then
         Return PrefixIgnored(extern, True, False)
      End If

      ' process overloads
      Dim symbolName As String = symbol.Name.ToLower
      If ProjectItem.DeclareOverloads.ContainsKey(symbolName) Then

         ' replace with overload Name
         Dim regNameMatch As Match = Regex.Match(symbolExtern, "\b" & symbol.Name & "\b", RegexOptions.IgnoreCase)

         For Each overload As VBSymbol In ProjectItem.DeclareOverloads(symbolName)

            ' substitute declaration name
            Dim overloadExtern As String
            ' The first whole-word occurrence of the declared name is replaced, so "Declare
            ' Function Foo Lib" becomes "Declare Function Foo2 Lib" for overload Foo2.
            overloadExtern = symbolExtern.Substring(0, regNameMatch.Index) & overload.Name &
                             symbolExtern.Substring(regNameMatch.Index + regNameMatch.Length)

            ' add an "Alias ..." clause for overloaded declarations
            If Not overloadExtern.ToLower.Contains(" alias ") AndAlso
               Not EqualStrings(symbol.Name, overload.Name) Then

               ' Without this Alias the renamed overload would look for an entry point under its
               ' own name.
               overloadExtern &= OutputCode.FormatCode(" Alias ""§0""", symbol.Name)
            End If

            Dim overloadExternOrg = OutputCode.FormatCode(overloadExtern & "(§0)§1§n",
                                                          ConvertSymbolList(overload.Parameters, Nothing),
                                                          returnType)

            ' replace "As VB6FixedString_xxx" parameters with "As String"; have to do it here
            ' since end result contains both converted and unconverted parameter lists.
            overloadExternOrg = Regex.Replace(overloadExternOrg, "\bAs\s+VB6FixedString(_\d+)?\b", "As String",
                                              RegexOptions.IgnoreCase)

            ' prevent double-insertion when all lists are equal
            If extern.Contains(overloadExternOrg) Then Continue For

            ' generate wrapper that allows keeping delegates alive
            Dim wrapperMethod As String = ""

            If overload.TestModifiers(SymbolModifiers.HasCallbackParameters) AndAlso
               symbol.GetBooleanPragma("wrapdeclarewithcallbacks", False) Then

               ' Stripping Declare, Lib and Alias leaves a plain method header, which becomes the
               ' wrapper's signature.
               wrapperMethod = OutputCode.FormatCode("§n' This wrapper method ensures that delegate values are kept alive between calls.§n") &
                               Regex.Replace(overloadExternOrg, "\b(Declare\s+|Lib "".+?""\s*|Alias "".+?""\s*)", "", RegexOptions.IgnoreCase)

               ' must add as many KeepAliveObjects6 statements as there are callback objects in the declare
               Dim arguments As String = ""
               For Each param As VBSymbol In overload.Parameters

                  arguments &= IIf(arguments.Length > 0, ", ", "") & param.Name

                  ' Only delegate-typed parameters are added, so callbacks stay referenced after
                  ' the native call returns.
                  If ProjectItem.DelegateMethods.Contains(param.TypeSymbol) Then
                     wrapperMethod &= OutputCode.FormatCode("§tKeepAliveObjects6.Add(§0)§n", param.Name)
                  End If
               Next

               ' Add the private method and the call back method
               wrapperMethod &= OutputCode.FormatCode("§t§0§1_Private(§2)§nEnd §3§n§n",
                                                      IIf(overload.Kind = SymbolKind.Function, "Return ", ""),
                                                      overload.Name, arguments, overload.Kind.ToString)

               ' convert the declare into a private declare with the name suffixed by _Private
               overloadExternOrg = Regex.Replace(overloadExternOrg, "\b" & symbol.Name & "\b\s+Lib", symbol.Name & "_Private Lib", RegexOptions.IgnoreCase)
               ' Only the wrapper stays visible, because the renamed declare is forced to Private
               ' whatever scope it had.
               overloadExternOrg = "Private " & Regex.Replace(overloadExternOrg, "\b(Public|Friend|Private)\b(?=.+\bDeclare\b)", "", RegexOptions.IgnoreCase)

               ' add an "Alias ..." clause if needed
               If Not Regex.IsMatch(overloadExternOrg, "\bAlias\s+""", RegexOptions.IgnoreCase) Then
                  ' The declare was renamed to _Private, so the Alias keeps it bound to the
                  ' overload's entry point.
                  paramIndex = overloadExternOrg.IndexOf("("c)
                  If paramIndex > 0 Then
                     overloadExternOrg = overloadExternOrg.Insert(paramIndex - 1, OutputCode.FormatCode(" Alias ""§0"" ", overload.Name))
                  End If
               End If
            End If

            ' Overloads are appended after the main declaration.
            extern &= overloadExternOrg & wrapperMethod
         Next
      End If

      ' this is only a heuristic
      extern = extern.Replace(" As System.Drawing.Color", " As Integer")

      Return extern
   End Function

   Private Function FindConstantAssignment(statIndex As Integer, symbol As VBSymbol, excludeTheStatement As Boolean) As String
      Dim retval As String = ""

      ' Any failure during the analysis is treated as "cannot merge", and the empty result leaves
      ' the statement in place.
      Try
         retval = FindConstantAssignmentCore(statIndex, symbol, excludeTheStatement)

      Catch ex As Exception

      End Try

      ' clean up temporary lists unless there was a constant assignment AND we'll exclude the statement
      If String.IsNullOrEmpty(retval) OrElse Not excludeTheStatement Then
         ' Converting the assignment may have queued warnings and default-member names. They are
         ' kept only when the statement is merged and excluded, so they surface with the
         ' declaration.
         NeedGetDefaultMember.Clear()
         PendingWarnings.Length = 0
         PendingIconWarning = False
      End If

      Return retval
   End Function

   Private Function FindConstantAssignmentCore(statIndex As Integer, symbol As VBSymbol, excludeTheStatement As Boolean) As String

      ' No disables merging, and Force skips the method-call checks below. The default is Yes.
      Dim mergeMode As ThreeValueMode = symbol.GetEnumPragma("mergeinitialization", ThreeValueMode.Yes)

      ' arrays can only have const initialization with an empty array expression
      If mergeMode = ThreeValueMode.No OrElse symbol.IsArray Then Return ""

      ' regex searching for any instance of the symbol name in the code text
      Dim symbolRegex As New Regex("\b" & symbol.Name & "\b", RegexOptions.IgnoreCase)

      ' symbols that must not have changed before the assignment
      Dim unsafeDependencies As VBSymbolCollection = New VBSymbolCollection
      Dim monitoredArrays As VBSymbolCollection = New VBSymbolCollection

      ' symbolized property assignment AND a following method call can be a problem
      Dim statUsesFields As Boolean = False
      Dim statCalledMethods As Boolean = False

      ' The scan runs forward from the declaration. Any control-flow keyword below aborts, because
      ' the assignment might then not run first or might run more than once.
      For index = statIndex To ProjectItem.Statements.Count - 1

         Dim stat As VBStatement = ProjectItem.Statements(index)
         If stat.IsRemarkOrEmpty(True) Then Continue For

         Select Case stat.Keyword
            Case "if", "if§", "select case",
           "do", "do while", "do until", "while",
           "for", "for each", "label§", "goto", "gosub", "on goto", "on gosub",
           "on error", "with",
           "end if", "end select", "loop", "next", "wend", "end with",
           "return", "open", "close",
           "end sub", "end function", "end property",
           "exit sub", "exit function", "exit property"

               Return ""

            Case "input", "line input", "get"

               ' we'll assume that any symbol can be changed if it's passed to a Get statement
               Return ""

            Case "load"

               ' don't try to initialize form (class var) symbols that way
               Return ""

            Case "redim", "redim preserve"
               For Each argument As VBArgument In stat.Arguments
                  Dim operandSymbol As VBSymbol = argument.Operands(0).Symbol

                  ' give up if the redimmed target isn't an array
                  If Not operandSymbol.IsArray Then Return ""
                  ' Redimmed arrays are monitored, so a source expression that reads them cannot
                  ' be merged.
                  monitoredArrays.AddIfMissing(operandSymbol)
               Next

            Case "dim", "static"
               ' collect the variable(s) to the left of our symbol since they are considered unsafe.
               For symIndex As Integer = stat.Symbols.Count - 1 To 0 Step -1

                  Dim dimSymbol As VBSymbol = stat.Symbols(symIndex)
                  If dimSymbol Is symbol Then Exit For
                  unsafeDependencies.Add(dimSymbol)
               Next

               ' dim and static don't otherwise cancel the search
               Continue For

            Case "const", "const§"

               ' flag all constants listed as unsafe dependents
               unsafeDependencies.AddRange(stat.Symbols)

               Continue For

            Case "let", "let§", "set", "lset", "rset"

               ' reached the end of the search if the symbol was modified (must be the left
               ' of the assignment in this case ("let a = a + 1")
               Dim target As VBSymbol = stat.Arguments(0).Symbol
               If target Is symbol Then

                  ' LSet and RSet assignments can't be merged
                  If IsAnyOf(stat.Keyword, "lset", "rset") Then Return ""

                  ' 3.1.771: check regex for more than one match, not just IsMatch 
                  If symbolRegex.Matches(stat.CodeText).Count > 1 Then Return ""

                  ' Set assigns an object reference, so the right side is converted as an object.
                  Dim rightKind As ArgumentKind = IIf(stat.Keyword = "set", ArgumentKind.Object, ArgumentKind.Scalar)
                  Dim statement As String = ConvertAssignment(stat, rightKind, "§1")

                  ' 3.1.724: check for default member assignments
                  If TranslateHelpers.UsesSetDefaultMember(statement) Then Return ""

                  ' make sure that there are no preassignments buried into the statement
                  If ProjectItem.TemporaryVariablePreAssignments.Length > 0 OrElse ProjectItem.TemporaryVariablePostAssignments.Length > 0 Then
                     ' note that before the reset these variables contain the value that was already added, so get rid of it
                     ProjectItem.TemporaryVariablePreAssignments = ""
                     ProjectItem.TemporaryVariablePostAssignments = ""

                     ' we can't merge if there are preassignments involved
                     Return ""
                  End If

                  ' These are every symbol read by the right-hand side.
                  Dim sourceSymbols As VBSymbolCollection = stat.Arguments(1).GetAllSymbols(Nothing)

                  ' abort if any symbol in the original constant expression has been modified
                  For Each sourceSymbol As VBSymbol In sourceSymbols
                     If unsafeDependencies.Contains(sourceSymbol) OrElse
                        monitoredArrays.Contains(sourceSymbol) Then Return ""
                  Next

                  ' 3.1.761: evaluate method calls UNLESS const init merging is set to Force
                  If mergeMode <> ThreeValueMode.Force Then

                     ' picking up initial property assignment when preceded by a method call or another modifiable prop
                     For Each srcSym As VBSymbol In sourceSymbols
                        ' A field read after any method call may already have been changed by that
                        ' call.
                        If srcSym.Kind = SymbolKind.ClassVar Then
                           If statCalledMethods Then Return ""
                        End If

                        ' methods and properties may return different values after fields were used or methods were called
                        If srcSym.IsMethodOrProperty AndAlso Not IsMovableVBAMethod(srcSym) AndAlso (statUsesFields Or statCalledMethods) Then Return ""
                     Next
                  End If

                  If excludeTheStatement Then
                     ' The marked statement is no longer emitted, since its value now lives in the
                     ' declaration.
                     stat.Keyword = "excluded§"
                  End If

                  Return statement
               End If

               ' add target symbol as unsafe dependency
               unsafeDependencies.AddIfMissing(target)
         End Select

         ' if the symbol is found in the code, we stop looking
         If symbolRegex.IsMatch(stat.CodeText) Then Exit For

         ' Side effects of statements passed over are collected for the checks at the assignment.
         If stat.HasArguments Then
            ' determine whether symbols are modified in the course of this statement
            For Each arg As VBArgument In stat.Arguments
               AnalyzeArgument(arg, unsafeDependencies, statUsesFields, statCalledMethods)
            Next
         End If
      Next

      Return ""
   End Function

   Private Sub AnalyzeArgument(arg As VBArgument, modifiedSymbols As VBSymbolCollection, ByRef statsUseFields As Boolean, ByRef statsCallMethods As Boolean)
      Dim argSymbol As VBSymbol = arg.Symbol

      ' test for field/property use
      If argSymbol.IsKindOf(SymbolKind.ClassVar, SymbolKind.Property) Then statsUseFields = True

      ' test for method calls
      If arg.Symbol.IsKindOf(SymbolKind.Function, SymbolKind.Sub, SymbolKind.Property) AndAlso
         Not IsMovableVBAMethod(arg.Symbol) Then
         statsCallMethods = True

         ' identify symbols that might be changed by the method call
         For Each argument As VBArgument In arg.Operands
            Dim sym As VBSymbol = argument.Symbol

            ' For a named argument the value is operand 1.
            If sym.Name = ":=" Then sym = argument.Operands(1).Symbol
            ' A variable passed to a method may be changed ByRef, so it becomes unsafe.
            If sym.IsVariableOrParameter(False) Then modifiedSymbols.AddIfMissing(sym)
         Next
      End If

      ' recursively check subsequent arguments
      For Each argument As VBArgument In arg.Operands
         ' Recursion covers nested calls and expressions.
         AnalyzeArgument(argument, modifiedSymbols, statsUseFields, statsCallMethods)
      Next
   End Sub

   ''' <summary>
   ''' VBA members are treated as movable, except DateAndTime, FileSystem, _HiddenModule, Rnd and
   ''' Input. Their results depend on when or how often they are called.
   ''' </summary>
   Private Function IsMovableVBAMethod(symbol As VBSymbol) As Boolean
      Dim parent As VBSymbol = symbol.ParentSymbol

      If parent Is Nothing OrElse Not parent.FullName.StartsWith("VBA.") Then Return False
      If IsAnyOf(parent.Name, "DateAndTime", "FileSystem", "_HiddenModule") Then Return False
      If IsAnyOf(symbol.Name, "Rnd", "Input") Then Return False

      Return True
   End Function

End Class
