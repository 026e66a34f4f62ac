Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.CodeDom.Compiler
Imports DorteTia.VB6Library.Events
Imports Microsoft.VisualBasic.CompilerServices
Imports VB = Microsoft.VisualBasic

Imports System.Reflection.BindingFlags
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

   '-------------------
   #Region " CONSTANTS "

   ' The name of the variable used to store the return value.

   #End Region

   '--------------------------------
   #Region " CODE GENERATION STATE "

   ' Number of With variables active in the current block.
   Friend WithVariablesCount As Integer = 0

   ' An array of generated names for With variables. The UBound of this array determines the max allowed nesting level.
   Friend WithVariableNames(100) As String

   ' Number of switch (select case) variables active in the current block.
   Friend SwitchVariablesCount As Integer = 0

   ' True if we are on a Select Case block and we are still processing the first case.
   Friend WaitingForFirstCase As Boolean = False

   ' Information for each Select/Case block in progress
   Private SelectCaseStack As New Stack(Of SelectCaseInfo)

   ' A dictionary used when generating the compilation constants for ugly boolean expression in Conditional
   ' Compilation attributes.
   Private GeneratedCompilationConstants As New StringDictionary(Of String)
   ''' <summary>
   ''' This is the reverse of GeneratedCompilationConstants: it maps a generated name to its
   ''' expression. The operator shortcuts search it.
   ''' </summary>
   Private GeneratedCompilationConstantNames As New StringDictionary(Of String)
   Private DefineExprCount As Integer = 0

   ' The foreach variables active in the current scope
   Friend ForeachVariables As New Stack(Of VBSymbol)

   ' Keyword starting in current scope ("for", "Do", ...)
   Private LoopStatementKeyword As New Stack(Of String)

   ' For each active scope, the label that must be inserted after the current for/do/while block (used to convert Exit statement).
   Private ExitLoopPendingLabels(100) As Integer

   ' Variables declared inside of a "for each" statement
   Public ForEachExclusiveVariables As New List(Of String)

   ' The number of single-line If statements found in a migrated method.
   Public PendingSingleLineIfs As Integer = 0

   ' The project item we are processing.

   ' The project containing the current project item.

   ' The solution containing the current project.
   Public ReadOnly Solution As VBSolution

   ' The ExpressionConverter used when generating code.

   #End Region

   '-------------------
   #Region " VARIABLES "

   ' A collection of delegate targets collected in all project items.
   Protected DelegateTargets As New VBSymbolCollection

   ' The StringBuilder with the current code.
   Protected ClassCodeBuilder As New StringBuilder

   ' A buffer with code to insert after property declarations.
   Protected PropertyCodeBuilder As New StringBuilder

   ' Code that needs to be inserted after the current statement, used for example in For Each loops.
   Protected SeparateMethodCodeBuilder As New StringBuilder

   ' A buffer containing interface code.
   Protected InterfaceCode As New StringBuilder

   ' True if we are processing a Single-Line If statement.
   Protected InsideSingleLineIf As Boolean = False

   ' True if the current method needs a cleanup before exiting.
   Protected MethodMustCleanup As Boolean = False

   ' True if the current method uses a try-catch block
   Protected MethodUsesTryCatch As Boolean = False

   ' A prefix added to every GoTo label
   Protected LabelPrefix As String = ""

   ' StringBuilder candidates in processed method
   Protected StringBuilderCandidates As New List(Of VBSymbol)

   '  The code for the Exit Sub/Function/Property statement.
   Protected MethodExitCode As String = ""

   ' The current indent level.
   Protected CodeIndentLevel As Integer = 0

   ' A buffer with code to add before current statement.
   Protected PendingCodeBuilder As New StringBuilder

   ' A buffer with pending warning comments (code at end of line)
   Protected PendingWarnings As New StringBuilder

   ' True if the current statement generated a warning message that require the warning icon.
   Friend PendingIconWarning As Boolean = False

   ' True if the output is inhibited.
   Protected OutputMode As MigrationMode = MigrationMode.On
   ' The "target" scope of the current OutputMode (-1 = module or class scope, -2 = outside the current class).
   Protected OutputModeScope As Integer = -1

   ' True if the next statement must be ignored.
   Protected IgnoreNextStatement As Boolean = False
   ' Used to restore OutputMode after an #Else directive.
   Protected CurrentBlockRemoveMode As MigrationMode = MigrationMode.Off

   ' A list of variables that need to be initialized with the value of their default member.
   Friend NeedGetDefaultMember As New List(Of String)
   Friend NeedSetDefaultMember As New List(Of String)

   ' A list of generated labels
   Friend GeneratedLabels As New StringDictionary(Of MigrationMode)

   ' True when the first statement of an unreachable block of code is processed.
   Protected StartOfUnreachableCode As Boolean = False

   ' True while we are generating code after an unconditional GoTo/Err.Raise/Return statement and
   ' before the next label.
   Protected InsideUnreachableCode As Boolean = False

   ' Default values of properties
   Private propertyDefaultValues As New StringDictionary(Of String)

   #End Region

   '-------------------
   #Region " CONSTRUCTOR "

   Public Sub New(ByVal projItem As VBProjectItem)
      Me.ProjectItem = projItem
      Me.Project = projItem.Project
      Me.Solution = Me.Project.Solution
      Me.Converter = New ExpressionConverter(Me)
      ' Preallocate the buffer for the generated code.
      Dim capacity As Integer = CInt(Me.ProjectItem.FileText.Length * 1.2 + 16)
      ' For a 1,000-character source file the capacity is 1,216. This replaces the builder created
      ' by the field initializer.
      Me.ClassCodeBuilder = New StringBuilder(capacity)
   End Sub

   #End Region

   '-------------------
   #Region " METHODS "

   ' Converts the current project item and returns the generated code.
   Public Function Convert() As String
      SetCodeBuilder(Me.ClassCodeBuilder, 0)
      GenerateFileHeader()
      ' Must stay paired with the PopSymbol after the footer, with both statement loops in
      ' between.
      Me.ProjectItem.PushSymbol(Me.ProjectItem.Symbol, True)
      Me.ProjectItem.WithStack.Clear()

      ' These statements are converted before the class header, so their output comes before the
      ' class declaration.
      For i As Integer = 0 To Me.ProjectItem.BeforeStatements.Count - 1
         ConvertStatement(Me.ProjectItem.BeforeStatements, i)
      Next

      GenerateClassHeader()

      For i As Integer = 0 To Me.ProjectItem.Statements.Count - 1
         ConvertStatement(Me.ProjectItem.Statements, i)
         ParseHelpers.CheckEscapeKeyIsPressed(i)
      Next

      GenerateClassFooter()
      Me.ProjectItem.PopSymbol()

      ' The whole file is still converted, but the generated text is discarded and replaced by a
      ' single comment line.
      If Me.ProjectItem.MustBeExcluded Then
         Return OutputCode.FormatCode("' §t** This file won't be included in migrated project **§n")
      End If

      ' Post-processing runs before the default-value and C# cast passes, which work on its
      ' result.
      Dim code As String = TranslateHelpers.PostProcessCode(GetCodeText(), Me.ProjectItem.Symbol, False, False)
      If Me.ProjectItem.RendersAsUserControl() Then
         code = ProcessDefaultValueAttributes(code)
      End If
      If TranslateHelpers.UseCSharp Then
         code = TranslateHelpersCS.ReplaceCastsToEnums(code, Me.Project)
      End If
      Return code
   End Function

   ' Generates the Option and Imports statements at the top of the file.
   Private Sub GenerateFileHeader()
      ' For C#, the header is written entirely by GenerateFileHeaderCS.
      If TranslateHelpers.UseCSharp Then
         GenerateFileHeaderCS()
         Return
      End If

      EmitCode(Me.Project.GetGlobalWarnings())

      If Me.ProjectItem.OptionCompare IsNot Nothing Then
         EmitCode("§0§n", Me.ProjectItem.OptionCompare)
      End If
      If Not Me.ProjectItem.OptionExplicit Then
         EmitCode("Option Explicit Off§n")
      End If
      EmitCode("Option Strict Off      ' Code migrated from VB6 has Option Strict disabled by default§n§n")

      EmitCode(Me.ProjectItem.BeforeCode)
      If Me.ProjectItem.BeforeCode.Length > 0 Then
         EmitCode("§n")
      End If

      ' Add the project-level imports to the item-level imports.
      For Each kvp As KeyValuePair(Of String, Boolean) In Me.Project.ImportedNamespaces
         Dim ns As String = kvp.Key
         If Not Me.ProjectItem.ImportedNamespaces.ContainsKey(ns) Then
            Me.ProjectItem.ImportedNamespaces.Add(ns, kvp.Value)
         End If
      Next

      For Each kvp As KeyValuePair(Of String, Boolean) In Me.ProjectItem.ImportedNamespaces
         ' Only entries set to True are emitted. Entries set to False stay in the dictionary.
         If kvp.Value Then
            EmitCode("Imports §0§n", kvp.Key)
         End If
      Next

      If Me.ProjectItem.UsesVB6LibraryDelegates OrElse Me.ProjectItem.GenerateEventDispatchers() Then
         EmitCode("Imports §0§n", GetType(VB6EventHandler).Namespace)
      End If
      If Me.ProjectItem.RequiresVBAlias Then
         EmitCode("Imports VB = Microsoft.VisualBasic§n")
      End If
      EmitCode("§n")
   End Sub

   ''' <summary>
   ''' This function generates (or retrieves if it already exists) a Compilation Constant
   ''' for a conditional compilation directive (#If/#ElseIf)
   ''' </summary>
   ''' <param name="expression">the expression to be evaluated</param>
   ''' <param name="okToGenerate">Flag used to reuse an existing constant if it is being 
   ''' used,but never generate it</param>
   ''' <param name="proposedName"></param>
   ''' <returns>A constant name or the original expression (if okToGenerate is False and 
   ''' no constant exists)</returns>
   ''' <remarks>
   ''' Compiler constants originate from VB "Conditional Compilation Constants" project
   ''' properties, that result in #const statements added by the compiler before compiling
   ''' the code. Therefore, their value cannot be altered at runtime. So, we need to generate 
   ''' these contants for conditional compilation statement that can't be translated to the
   ''' .NET equivalents.
   ''' </remarks>
   Private Function GetGenerateCompilationConstantCS(ByVal expression As String, ByVal okToGenerate As Boolean, Optional ByVal proposedName As String = Nothing) As String

      ' If the name exists already, use it
      If Me.ProjectItem.CompilerConstants(expression) IsNot Nothing Then
         ' The expression is already a known constant name, so it is returned as it is.
         Return expression
      End If

      ' Test if the expression matches a basic expressions involving two symbols
      If proposedName IsNot Nothing Then
         ' For example, "A_LT_B" gives first "A", op "LT" and second "B". When the name does not
         ' match, the groups are empty and the checks below are skipped.
         Dim m = Regex.Match(proposedName, "^(?<first>\w+)_(?<op>(EQ|NE|LT|LE|GT|GE|PLUS|MUL))_(?<second>\w+)$")
         Dim negOp As String = Nothing
         Dim commuteOp As String = Nothing
         Dim invOp As String = Nothing
         Dim op = m.Groups("op").Value
         Dim first = m.Groups("first").Value
         Dim second = m.Groups("second").Value
         If m.Success Then
            Select Case op
               Case "EQ" : negOp = "NE" : commuteOp = "EQ" : invOp = "NE"
               Case "NE" : negOp = "EQ" : commuteOp = "NE" : invOp = "EQ"
               Case "LT" : negOp = "GE" : commuteOp = "GT" : invOp = "LE"
               Case "LE" : negOp = "GT" : commuteOp = "GE" : invOp = "LT"
               Case "GT" : negOp = "LE" : commuteOp = "LT" : invOp = "GE"
               Case "GE" : negOp = "LT" : commuteOp = "LE" : invOp = "GT"
               Case "PLUS", "MUL" : commuteOp = op
            End Select
            ' Are we testing for the negation?
            If negOp IsNot Nothing Then
               ' If "A_GE_B" already exists, then "A_LT_B" is returned as "Not A_GE_B".
               Dim negName = OutputCode.FormatCode("§0_§1_§2", first, negOp, second)
               If Me.GeneratedCompilationConstantNames.ContainsKey(negName) Then
                  Return "Not " & negName
               End If
            End If
            ' Are we testing for the commute operator?
            If commuteOp IsNot Nothing Then
               ' Swapping the operands with the mirrored operator keeps the meaning, so "B_GT_A"
               ' stands for "A_LT_B". PLUS and MUL only commute.
               Dim commName = OutputCode.FormatCode("§0_§1_§2", second, commuteOp, first)
               If Me.GeneratedCompilationConstantNames.ContainsKey(commName) Then
                  Return commName
               End If
            End If
            ' Are we testing for the inverse operator?
            If invOp IsNot Nothing Then
               ' "B_LE_A" is the opposite of "A_LT_B", so it is reused as "Not B_LE_A".
               Dim invName = OutputCode.FormatCode("§0_§1_§2", second, invOp, first)
               If Me.GeneratedCompilationConstantNames.ContainsKey(invName) Then
                  Return "Not " & invName
               End If
            End If
         End If
      End If

      Dim name As String = Nothing
      ' If the constant has already been generated, return it.
      If Not Me.GeneratedCompilationConstants.TryGetValue(expression, name) Then
         ' If the constant does not exist and we cannot generate it, just return the input expression.
         If Not okToGenerate Then
            Return expression
         End If

         ' Generate the constant name.
         If proposedName IsNot Nothing Then
            name = proposedName
         Else
            ' The counter belongs to this generator, so names run DEFINE_EXPR_1, DEFINE_EXPR_2 and
            ' so on within one file.
            Me.DefineExprCount += 1
            name = OutputCode.FormatCode("DEFINE_EXPR_§0", Me.DefineExprCount)
         End If

         ' Add to the collection
         Me.GeneratedCompilationConstants.Add(expression, name)
         ' Two expressions can propose the same name. The reverse map keeps the first expression.
         If Not Me.GeneratedCompilationConstantNames.ContainsKey(name) Then
            Me.GeneratedCompilationConstantNames.Add(name, expression)
         End If

         ' Registering the constant makes a later lookup by this name succeed at the first check.
         Dim compilationConst As New VBSymbol(name, SymbolKind.CompilerConst, expression, Nothing)
         Me.ProjectItem.CompilerConstants.Add(compilationConst)
      End If

      Return name
   End Function

   ' This function goes through the migrated code and removes the return variable
   ' when the method can return its value directly.
   Private Function PurgeReturnVariableCS(ByVal text As String) As String
      ' This marker is written over lines to drop. Filter removes every line containing it, so it
      ' must never appear in real output.
      Const indexToDelete As String = "§§§°°°£££&E£(Y£E£(/CEBCEO"

      ' Stays True only between a switch and its first case, so the first case is not taken as a
      ' fall-through path.
      Dim lastKeyword As Boolean
      Dim lines() As String = Functions.SplitLines(text)

      ' pre-process the string, looking for return statements
      ' that come after the close parenthesis. If found, move the return
      ' statement to the line after
      Dim rx As New Regex("^(?<spaces>\s*)(?<rem>//|try {.+?})?(?<open>{)?(?<code>.+?)\s*(?<close>})?\s*$")
      ' This pre-pass copies comment lines and single-line try blocks unchanged. It moves a
      ' leading "{" and a trailing "}" onto their own lines and splits every "return _retValue;"
      ' onto its own line. For example, "{ x = 1; return _retValue; }" becomes "{", a tab-indented
      ' "x = 1; ", "return _retValue;" and "}".
      Dim codeLines As New List(Of String)
      Dim returnText As String = OutputCode.FormatCode("return §0;", ReturnVariableName)

      For index As Integer = 0 To lines.Length - 1
         Dim statement As Match = rx.Match(lines(index))
         If statement.Groups("rem").Success Then
            codeLines.Add(lines(index))
         Else
            Dim spaces As String = statement.Groups("spaces").Value
            Dim code As String = statement.Groups("code").Value.Trim()

            If statement.Groups("open").Success Then
               codeLines.Add(spaces & "{")
               ' The tab indents the statements that followed the brace one level deeper than the
               ' brace.
               code = vbTab & code
            End If

            Dim startOfText As Integer = code.IndexOf(returnText)
            If startOfText < 0 OrElse code = returnText Then
               codeLines.Add(spaces & code)
            Else
               If startOfText > 0 Then
                  codeLines.Add(spaces & code.Substring(0, startOfText))
               End If
               codeLines.Add(spaces & returnText)
               If startOfText + returnText.Length < code.Length Then
                  codeLines.Add(spaces & code.Substring(startOfText + returnText.Length))
               End If
            End If

            If statement.Groups("close").Success Then
               codeLines.Add(spaces & "}")
            End If
         End If
      Next

      ' set the lines array
      lines = codeLines.ToArray()

      ' Searches for return statements, declarations of the return variable,
      ' reusages of the return variable, different scope opening and closing,
      ' goto and condition statements.
      Dim pattern As String = OutputCode.FormatCode("((?<rem>^(\s*//|\s*$))|(?<try>^\s*try {.+?})|(?<open>\s*{\s*$)|(?<close>\s*}\s*$)|(?<retvar>^\s*return\s+§0;\s*$)|^\s*\S+\s+§0\s*=\s*(?<decl>\S+);\s*$|(?<var>^.*\b§0\b)|(?<! => {)(?<!"")\b(?<ret>return|goto)\b|^\s*(?<keyword>(if|else if|else|switch|case|break)\b|default:)|(?<label>^\s*\w+:))", ReturnVariableName)
      ' The alternatives are tried in order at each position, so each matched line sets exactly
      ' one group. Blank lines count as rem. The decl group captures the initial value, for
      ' example "0" from "int _retValue = 0;".
      Dim matchTheseLinesRegex As New Regex(pattern)

      ' Zero means no purge is pending. Any other use of the return variable resets it to zero.
      Dim indexForLastDeclaration As Integer = 0
      Dim returnVarValue As String = ""
      Dim nestedLevel As Integer = 0
      Dim returnStatements As New List(Of Integer)
      ' Each element holds the state of one brace level, which limits nesting below a declaration
      ' to 100 levels.
      Dim nestedStatementInfo(100) As NestingLevelInfo
      Dim returnVariableRegex As New Regex("\b" & ReturnVariableName & "\b")

      ' Loop each line in the code
      For i As Integer = 0 To lines.Length - 1
         Dim statementMatch As Match = matchTheseLinesRegex.Match(lines(i))
         If statementMatch.Success Then

            ' Skip comments and empty lines
            If statementMatch.Groups("rem").Success Then
               Continue For
            End If

            If statementMatch.Groups("try").Success Then
               ' A try block that uses the return variable cancels the purge
               If returnVariableRegex.IsMatch(lines(i)) Then
                  indexForLastDeclaration = 0
               End If

            ElseIf statementMatch.Groups("decl").Success Then
               ' Declaration of the return variable: start a new search range
               indexForLastDeclaration = i
               returnVarValue = statementMatch.Groups("decl").Value
               nestedLevel = 0
               nestedStatementInfo(nestedLevel) = New NestingLevelInfo()
               returnStatements.Clear()

            ElseIf nestedLevel >= 0 Then

               ' Scope tracking runs only while nestedLevel is not negative, from a declaration
               ' until its method closes. After the purge it stays idle until the next
               ' declaration.
               If statementMatch.Groups("open").Success Then
                  ' Open scope
                  nestedLevel += 1
                  nestedStatementInfo(nestedLevel) = New NestingLevelInfo()

               ElseIf statementMatch.Groups("close").Success Then
                  ' Close scope
                  nestedLevel -= 1

                  ' When a keyword's block closes and the end of its body is still reachable, not
                  ' every path of that statement returns.
                  If nestedLevel >= 0 AndAlso Not String.IsNullOrEmpty(nestedStatementInfo(nestedLevel).Keyword) Then

                     If Not nestedStatementInfo(nestedLevel + 1).UnreachableCode Then
                        nestedStatementInfo(nestedLevel).AllPathsReturn = False
                     End If

                     If Functions.IsAnyOf(nestedStatementInfo(nestedLevel).Keyword, "if", "else if") Then
                        ' Code after the block is reachable unless an else block follows
                        For j As Integer = i + 1 To lines.Length - 1
                           Dim nextMatch As Match = matchTheseLinesRegex.Match(lines(j))
                           If nextMatch.Groups("rem").Success Then
                              Continue For
                           End If
                           If nextMatch.Groups("keyword").Success AndAlso nextMatch.Groups("keyword").Value = "else" Then
                              Exit For
                           End If
                           nestedStatementInfo(nestedLevel).UnreachableCode = False
                           Exit For
                        Next

                     ElseIf nestedStatementInfo(nestedLevel).Keyword = "case" Then
                        nestedStatementInfo(nestedLevel).UnreachableCode = False

                     ElseIf Functions.IsAnyOf(nestedStatementInfo(nestedLevel).Keyword, "else", "default:") Then
                        ' Code after an else or default block is unreachable only when every
                        ' branch returned.
                        nestedStatementInfo(nestedLevel).UnreachableCode = nestedStatementInfo(nestedLevel).AllPathsReturn
                     End If

                  ElseIf nestedLevel < 0 AndAlso indexForLastDeclaration > 0 Then
                     ' Purge variable
                     lines(indexForLastDeclaration) = indexToDelete
                     ' The method's closing brace has taken the level below zero with no
                     ' cancelling use seen. The declaration line is marked for deletion, and each
                     ' reachable return gets the initial value, so "return _retValue;" becomes
                     ' "return 0;".
                     For Each stmtIndex As Integer In returnStatements
                        lines(stmtIndex) = lines(stmtIndex).Replace(ReturnVariableName, returnVarValue)
                     Next
                  End If

               ElseIf statementMatch.Groups("ret").Success Then
                  ' A return or goto anywhere on the line makes the rest of this scope
                  ' unreachable. Lambda bodies opened with " => {" and text right after a quote
                  ' are excluded by the lookbehinds.
                  nestedStatementInfo(nestedLevel).UnreachableCode = True

               ElseIf statementMatch.Groups("label").Success Then
                  ' A label can be a goto target, so code after it is reachable again.
                  nestedStatementInfo(nestedLevel).UnreachableCode = False

               ElseIf statementMatch.Groups("var").Success Then
                  ' The return variable is used elsewhere: cancel the purge
                  indexForLastDeclaration = 0

               ElseIf statementMatch.Groups("retvar").Success Then
                  ' If code is unreachable, remove it
                  If nestedStatementInfo(nestedLevel).UnreachableCode Then
                     ' A return of the variable that can never run is dropped instead of being
                     ' rewritten.
                     lines(i) = indexToDelete
                  Else
                     ' Add the return line to the list
                     returnStatements.Add(i)
                  End If

               ElseIf statementMatch.Groups("keyword").Success Then
                  Dim keyword As String = statementMatch.Groups("keyword").Value
                  If Functions.IsAnyOf(keyword, "case", "default:", "break") AndAlso nestedLevel = 0 Then
                     Debugger.Break()
                  Else
                     Select Case keyword
                        Case "if"
                           nestedStatementInfo(nestedLevel).Keyword = keyword
                           nestedStatementInfo(nestedLevel).AllPathsReturn = True

                        Case "else"
                           nestedStatementInfo(nestedLevel).Keyword = keyword

                        Case "switch"
                           nestedStatementInfo(nestedLevel).Keyword = keyword
                           nestedStatementInfo(nestedLevel).AllPathsReturn = True
                           ' Necessary to determine the coverage of the case statements (no fall through allowed).
                           lastKeyword = True

                        Case "case"
                           ' The case line sits inside the switch braces, so the switch's state is
                           ' one level up.
                           nestedStatementInfo(nestedLevel - 1).Keyword = keyword
                           ' A case reached while the previous case body could still run to its
                           ' end means some path does not return.
                           If Not lastKeyword AndAlso Not nestedStatementInfo(nestedLevel).UnreachableCode Then
                              nestedStatementInfo(nestedLevel - 1).AllPathsReturn = False
                           End If
                           lastKeyword = False
                           nestedStatementInfo(nestedLevel).UnreachableCode = False

                        Case "default:"
                           nestedStatementInfo(nestedLevel - 1).Keyword = keyword
                           If Not nestedStatementInfo(nestedLevel).UnreachableCode Then
                              nestedStatementInfo(nestedLevel - 1).AllPathsReturn = False
                           End If
                           nestedStatementInfo(nestedLevel).UnreachableCode = False

                        Case "break"
                           ' A break after code that always returns can never run, so it is
                           ' deleted.
                           If Functions.IsAnyOf(nestedStatementInfo(nestedLevel - 1).Keyword, "case", "default:") AndAlso nestedStatementInfo(nestedLevel).UnreachableCode Then
                              lines(i) = indexToDelete
                           End If
                     End Select
                  End If
               End If
            End If
         End If
      Next

      ' now, remove the deleted lines
      lines = Filter(lines, indexToDelete, False)
      Return Join(lines, vbNewLine)
   End Function

   ' Called when generating the code for a While/Do/For/For Each statement.
   Private Sub ProcessLoopStart(ByVal keyword As String)
      ' Reset the label for the last Loop statement in the current scope.
      Me.ExitLoopPendingLabels(Me.LoopStatementKeyword.Count) = 0

      ' The slot index is the loop depth before the push, so each nesting depth has its own
      ' pending label. The array size limits nesting to 100 loops.
      Me.LoopStatementKeyword.Push(keyword.Trim())
   End Sub

   ' Called when generating the code for a Next/Loop statement.
   Private Sub ProcessLoopEnd(ByVal isForLoop As Boolean, ByRef code As String)
      If Me.LoopStatementKeyword.Count = 0 Then Return
      Dim keyword = Me.LoopStatementKeyword.Pop().Trim()

      ' After the pop, Count equals the depth used in ProcessLoopStart, so this reads the same
      ' slot.
      Dim label = Me.ExitLoopPendingLabels(Me.LoopStatementKeyword.Count)

      If label > 0 Then
         ' A non-zero value means an Exit was converted into a jump. The empty statement after the
         ' label is needed because a C# label must precede a statement.
         code &= OutputCode.FormatCode("ExitLoop_§0: ;", label)
      End If

   End Sub

   ' This method merges multiple ErrHelper.IgnoreError statements that are subsequent.
   Private Function MergeIgnoreErrorCallsCS(ByVal text As String) As String
      ' The post group is present only when the IgnoreError call closes on the same line. Without
      ' it the call spans several lines.
      Dim pattern As String = OutputCode.FormatCode("^(?<tab>\s*)(?<pre>§h.IgnoreError\()\s*(?<stat>\(\) => {.+?\s*}?)(?<post>\);\s*(//.+)?)?$")
      Dim expr2 As New Regex(pattern)

      Dim lines() As String = Functions.SplitLines(text)

      ' Zero means no run of IgnoreError calls is pending.
      Dim firstIERow As Integer
      Dim insideMultiLineIE As Boolean
      Dim lastIERow As Integer
      Dim prevIERow As Integer

      For i As Integer = 0 To lines.Length - 1
         Dim ieMatch As Match = expr2.Match(lines(i))
         If ieMatch.Success Then
            ' We found a new "IgnoreError(() => ..."
            If firstIERow = 0 Then
               firstIERow = i
            End If
            lastIERow = i
            ' if it doesn't end with "... );" then it is multi-line
            If Not ieMatch.Groups("post").Success Then
               insideMultiLineIE = True
            End If

         ElseIf insideMultiLineIE Then
            ' this is the end of a multi-line IgnoreError(
            If lines(i).EndsWith("} );") Then
               insideMultiLineIE = False
            End If
            lastIERow = i

         ElseIf lines(i).Trim().Length <> 0 Then
            ' skip comments
            If lines(i).TrimStart().StartsWith("//") Then
               Continue For
            End If

            ' A run is rewritten only when it covers more than one line. The consecutive calls
            ' become one IgnoreError call whose lambdas follow on tab-indented lines, separated by
            ' commas.
            If firstIERow > 0 AndAlso firstIERow < lastIERow Then
               ' we found a second (or more) IgnoreError(...
               For j As Integer = firstIERow To lastIERow
                  ieMatch = expr2.Match(lines(j))

                  Dim tab = ieMatch.Groups("tab").Value                ' tabulation to preserve indentation
                  Dim code = ieMatch.Groups("stat").Value              ' code in lambda
                  Dim isMultiline = False
                  If ieMatch.Success AndAlso Not ieMatch.Groups("post").Success Then
                     insideMultiLineIE = True
                  ElseIf insideMultiLineIE AndAlso lines(j).EndsWith("} );") Then
                     insideMultiLineIE = False
                     isMultiline = True
                     ' Drops the trailing ");" of "} );", keeping the closing brace of the lambda.
                     code = lines(j).Remove(lines(j).Length - 2)
                  End If

                  If j = firstIERow Then
                     ' the first call becomes the header of the merged call
                     lines(j) = OutputCode.FormatCode("§0§1§n§0§t§2", tab, ieMatch.Groups("pre").Value, code)
                     If Not insideMultiLineIE Then
                        lines(j) &= ","
                     End If
                     prevIERow = j

                  ElseIf Not ieMatch.Success AndAlso Not isMultiline Then

                     ' fix last line of header
                     If j = lastIERow Then
                        Dim prevLine As String = lines(prevIERow)
                        lines(prevIERow) = prevLine.Remove(prevLine.Length - 1) & OutputCode.FormatCode("§n);")
                     End If

                  ElseIf j < lastIERow Then
                     ' an intermediate lambda, just add tabulation
                     lines(j) = OutputCode.FormatCode("§0§t§1", tab, code)
                     If Not insideMultiLineIE Then
                        lines(j) &= ","
                     End If
                     prevIERow = j
                  Else
                     ' last lambda, close the merged call
                     lines(j) = OutputCode.FormatCode("§0§t§1§n§0);", tab, code)
                  End If
               Next
               firstIERow = 0

            Else
               firstIERow = 0
            End If
         End If
      Next

      Return Join(lines, vbNewLine)
   End Function

   ' Returns True if the current statement is a Set For the FOreach variable
   Private Function ForeachVariableIsAssigned(ByVal statIndex As Integer, ByVal symbol As VBSymbol) As Boolean

      ' This function searches the end of the current For/Next loop looking for a Set on the For Each control variable.
      ' The search is "aware" of nested For loops.
      Dim forNext As Integer = 0
      For i As Integer = statIndex To Me.ProjectItem.Statements.Count - 1
         Dim stat = Me.ProjectItem.Statements(i)

         Select Case stat.Keyword
            Case "for", "for each"
               forNext += 1

            Case "next"
               ' A "next i, j" line closes two loops, so forNext drops by 2.
               forNext -= stat.CodeTextSingleLine.Split(","c).Length
               If forNext <= 0 Then Return False

            Case "let", "let§", "set", "lset", "rset"
               If stat.Arguments(0).Symbol Is symbol Then
                  Return True
               End If

            Case "end sub", "end function", "end property"
               ' Reaching the end of the method counts as assigned.
               Return True

         End Select
      Next

      ' Not found
      Return False

   End Function

   ' This is similar to ConvertExpression. It processes a constant Boolean expression within a Conditional
   ' Compilation directive and the type and variable names are translated to the .NET equivalent.
   Public Function ConvertConstantExpressionCS(ByVal code As String, Optional ByVal includeModuleName As Boolean = False) As String
      Dim result As New StringBuilder

      ' String literals are matched whole, so words inside quotes are not translated. C# casts are
      ' kept, and any other text is copied one character at a time.
      For Each tokenMatch As Match In Regex.Matches(code, """.*?""|\((bool|byte|short|int|float|double|decimal|string|DateTime)\)|(?<op>\b(?:And|Or|Not|Mod)\b)|(?<id>\w+(\.\w+)*)|.+?", RegexOptions.IgnoreCase)
         ' Start current code with current match
         Dim currentCode As String = tokenMatch.Value

         ' Dotted names are already qualified and are copied unchanged.
         If tokenMatch.Groups("id").Success AndAlso Not currentCode.Contains(".") Then
            ' When we find a symbol name, prepend the name of its parent
            Dim currSymbol As VBSymbol = Me.ProjectItem.FindSymbol(currentCode, Nothing, False, Nothing, "")
            If currSymbol IsNot Nothing AndAlso currSymbol.ParentSymbol IsNot Nothing Then
               currentCode = currSymbol.ParentSymbol.Name & "." & currentCode
               ' Replace with the name in file scope, taking aliases into account
               currentCode = Me.Converter.UseProjectNameCS(currSymbol, currentCode)
            End If

         ElseIf tokenMatch.Groups("op").Success Then
            ' We found a VB operator
            Select Case tokenMatch.Groups("op").Value.ToLower()
               Case "and" : currentCode = "&"
               Case "or" : currentCode = "|"
               Case "not" : currentCode = "~"
               Case "mod" : currentCode = "%"
            End Select

         End If

         ' Append code to output buffer
         result.Append(currentCode)
      Next

      ' return the generated code
      Return result.ToString()
   End Function

   ' True if we need to declare a temporary variable for the specified With argument.
   Private Function WithArgumentRequiresTemporaryVariableCS(ByVal argument As VBArgument) As Boolean
      ' Never use a temporary variable on variables ...
      If argument.Symbol.IsVariableComponentOrParameter(False) Then
         Return False
      End If

      ' ... or structures ...
      Dim parentArgument As VBArgument = Nothing
      Dim firstSymbol = argument.GetRightmostOperand(parentArgument).Symbol
      ' A result that is not a declared Type always needs a temporary variable.
      If firstSymbol.TypeSymbol Is Nothing OrElse firstSymbol.TypeSymbol.Kind <> SymbolKind.Type Then
         Return True
      End If

      ' Not if it's something like MyStruct.Value (with Value declared as a variable)
      Do
         ' This walks down the right operands of the "." chain until it reaches the rightmost
         ' symbol. For "MyStruct.Value", the "." node leads straight to Value, and the function
         ' returns False.
         Select Case argument.Symbol.IsKindOf(SymbolKind.Function, SymbolKind.Property, SymbolKind.PropertyGet)
            Case True
               Return True               ' We must always use a temporary variable for method calls.
            Case False
               ' We cannot use a temporary variable when using ByRef structure members.
               If argument.Symbol.Name <> "." Then
                  Return True
               End If

               ' Now inspect the right operand.
               argument = argument.Operands(1)
         End Select

      Loop Until argument.Symbol Is firstSymbol

      Return False
   End Function

   #End Region

End Class
