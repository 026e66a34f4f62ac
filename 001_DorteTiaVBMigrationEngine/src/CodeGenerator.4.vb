Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

    ' name of the generated return variable (if required)

#Region "Properties"

    ' number of enclosing With blocks

    ' number of switch variables for Select Case statements

    ' True if we just pushed conditions on a SelectCase stack

    ' info about the enclosing Select Case statements

    ' local variable belonging to a For Each statement

    ' keyword of enclosing loops

    ' labels to declare after loop step code

    ' switch to force the transformation of On Error GoTo to try/catch even 
    ' if the project is not supported for this conversion
    Public ForceOnErrorGotoToTryCatch As Boolean

    ' switch to force the use of lambdas for inline On Error Resume Next or GoTo

    ' True if we are inside a lambda executed in the On Error Resume Next mode
    Public InsideIgnoreError As Boolean

    ' local variables that are uninitialized when entering a For Each loop
    ' and are therefore safe against "uninitialized variable" warning

    ' the current project item

    ' the associated expression converter

#End Region

#Region "Fields"

    ' builder for separate methods

    ' builder for method code that must be saved because of unsupported language features
    Protected SaveCodeBuilder As StringBuilder

    ' True if we are generating a single-line if statement 

    ' total number of Return labels in this method
    Protected ReturnLabelCount As Integer

    ' total number of Skip labels in this method
    Protected SkipLabelCount As Integer

    ' total number of On goto statements in the method
    Protected OnGotoCount As Integer

    ' text with the (optional) epilogue code for the current method
    Protected MethodEpilogueCode As String

    ' True if variables of the method must cleaned up, either in Finally block or before returning

    ' True if method body is enclosed in try-catch (used with On Error GoTo cleanup handlers)

    ' optional prefix string for generated labels

    ' possible StringBuilder variable names, in order of preference

    ' code to emit before returning from a method

#End Region

#Region "Fields passed from VBProjectItem"

    ' number of tabs to insert at begin of line

    ' current code builder

    ' current conversion mode

    ' ignore the first generated statement only when changing mode

    ' current conversion mode inside an unsupported block

    ' True if the method body must be rendered as remarks
    Protected RemarkMethodBody As Boolean

    ' new Generated Labels info

    ' first statement which can be reached

    ' True if we are processing an unreachable statement

#End Region

#Region "Constants"

    ' runtime class which handles the Gosub/Return calls
    Protected Const returnStackName As String = "_vb6ReturnStack"

    ' runtime class which handles the Gosub/Return calls
    Protected Const returnHandlerName As String = "_vb6ReturnHandler"

    ' prefix used for the gosub entry points
    Protected Const returnLabelName As String = "ReturnLabel_"

#End Region

#Region "Error handling"

    ''' <summary>
    ''' Emits a warning for the specified text when in inline 
    ''' On Error Resume Next mode
    ''' </summary>
    ''' <param name="outputText">The text to be checked, passed by reference</param>
    Public Function CheckIgnoreErrorExpr(ByRef outputText As String) As String

        ' don't do anything if we are not in inline On Error Resume Next mode
        If Not ConvertOnErrorResumeNextToLambdas Then Return outputText

        ' lambdas aren't supported in this context
        AppendWarning(VB6WarningID.LambdasNotSupported)

        ' The text is returned unchanged; only a warning is recorded when lambdas are active.
        Return outputText

    End Function

    ''' <summary>
    ''' Wraps the specified expression in a C# lambda, and returns an IsErrorOccurred()
    ''' call to check the error state
    ''' </summary>
    ''' <param name="arg">An argument that must be converted to a lambda</param>
    ''' <param name="outputText">The text to be wrapped</param>
    Public Function CheckIgnoreErrorBool(ByVal arg As VBArgument, ByVal outputText As String) As String

        ' don't do anything if we are not in inline On Error Resume Next mode
        If Not ConvertOnErrorResumeNextToLambdas Then Return outputText

        ' don't do anything if the code is failproof
        If Not CanThrowException(arg) Then Return outputText

        ' check if the text contains any byref parameter: lambdas require byval parameters
        If UsesByrefParameters(outputText) Then
            ' C# lambdas cannot capture ref parameters, so the expression is left unwrapped and a
            ' warning is raised instead.
            AppendWarning(VB6WarningID.LambdaExpressionInByrefContext)
        Else
            ' wrap the original expression in a conditional lambda
            outputText = FormatCode("§h.IgnoreErrorBool( () => {return §0;} )", outputText)
        End If

        Return outputText

    End Function

    ''' <summary>
    ''' Decides whether an expression needs an IgnoreErrorBool wrapper. Arithmetic and other
    ''' non-comparison binary operators count as throwing outright, without looking at their
    ''' operands. Comparison and logical operators throw only if one of their operands does.
    ''' </summary>
    Private Function CanThrowException(ByVal arg As VBArgument) As Boolean

        ' don't do anything for literals and symbolic references
        If arg.Symbol.Kind = SymbolKind.BinaryOperator Then
            ' comparison and logical operators can't throw, all others can
            If Not IsAnyOf(arg.Symbol.Name, "=", "<>", "<", "<=", ">", ">=", "and", "or", "xor", ":=", "is", "eqv", "imp", "typeof") Then Return True
        End If

        If arg.Symbol.Kind = SymbolKind.UnaryOperator Then
            ' the Not operator can't throw, all others can
            If Not IsAnyOf(arg.Symbol.Name, "not") Then Return True
        End If

        If arg.Symbol.IsKindOf(SymbolKind.Function, SymbolKind.Property, SymbolKind.PropertyGet) Then
            ' consider functions and properties as throwing functions
            Return True
        End If

        ' now check the operands
        For Each operand As VBArgument In arg.Operands
            ' Returning on the first throwing operand is enough; an argument with no operands that
            ' is not a function or property, such as a literal or a plain variable reference,
            ' falls through to False.
            If CanThrowException(operand) Then Return True
        Next

        ' if we got this far this argument is safe to ignore
        Return False

    End Function

    ''' <summary>
    ''' Wraps the specified text in a C# lambda or try-catch block, in order to support 
    ''' inline mode On Error Resume Next
    ''' </summary>
    ''' <param name="outputText">The text to be wrapped, passed by reference</param>
    Public Function CheckIgnoreError(ByRef outputText As String) As String

        ' don't do anything if we are not in inline On Error Resume Next mode
        If Not ConvertOnErrorResumeNextToLambdas Then Return outputText

        ' add the pre- and post-assignments before the statement
        outputText = GetTemporaryVariablePreAssignmentsCS() & outputText & GetTemporaryVariablePostAssignmentsCS()

        ' don't wrap if there is a possible byref parameter
        Dim normalTryBlock As Boolean = Not UsesByrefParameters(outputText)

        ' The pre- and post-assignments are now inside the wrapper, so they run under the same
        ' error suppression as the statement. They have also been cleared from ProjectItem, so the
        ' Emit... helpers will not output them a second time.
        If normalTryBlock Then
            ' The lambda form cannot be used when a ByRef parameter appears, because a C# lambda
            ' cannot capture it. That case takes the inline try-catch branch below.
            outputText = FormatCode("§h.IgnoreError( () => {§0} );", outputText.Trim)

        Else
            ' wrap the original statement in a local try-catch block
            outputText = FormatCode("try { §0 } catch (Exception _ex) { §h.SetError(_ex); }", outputText)

        End If

        ' return the converted text
        Return outputText

    End Function

    ''' <summary>
    ''' Tells whether one of the current method's ByRef parameters are used
    ''' in the specified code block.
    ''' </summary>
    ''' <param name="code">A C# code text</param>
    ''' <returns>Whether the code contains a ByRef parameter of this method</returns>
    Private Function UsesByrefParameters(ByVal code As String) As Boolean

        ' get the type info for the current method
        Dim procInfo As VBSymbol = ProjectItem.PeekSymbol

        ' look for all parameters
        For Each param As VBSymbol In procInfo.Parameters
            ' Any word matching the parameter's NetName counts, including a local or member with
            ' the same name, in any case. A false match only sends the code down the try-catch
            ' path.
            Dim vbParam As VBSymbol = param
            Dim isOptional As Boolean = False
            ' Both flags go into RendersAsByVal as False; their values afterwards are not read
            ' here.
            Dim isParamArray As Boolean = False

            ' process only Byref parameters
            If Not vbParam.RendersAsByVal(isOptional, isParamArray) Then
                ' if current param renders as ByRef and is used in text, we have a problem
                If Regex.IsMatch(code, FormatCode("\b§0\b", param.NetName), RegexOptions.IgnoreCase) Then Return True
            End If
        Next

        Return False

    End Function

#End Region

#Region "VBtoCS additions for temporary variables"

    ''' <summary>
    ''' Adds the text with the initializations of temporary variables stored 
    ''' in the current symbol
    ''' </summary>
    Private Sub EmitTemporaryVariablePreAssignmentsCS(ByVal keyword As String)

        ' get any code to assign temporary variables
        Dim preAssignOutput As String = GetTemporaryVariablePreAssignmentsCS()

        ' if there is some pre-assignment...
        If Not String.IsNullOrEmpty(preAssignOutput) Then

            ' ...make sure that we are in regular On Mode...
            If OutputMode <> MigrationMode.On Then Return
            ' The pending text was already cleared by the call above, so on these early exits it
            ' is dropped, not carried over to the next statement.
            If IgnoreNextStatement Then Return
            If RemarkMethodBody Then Return

            ' ...and that the assignment code can be rendered here
            If IsAnyOf(keyword, "elseif", "while", "do while", "do until", "loop while", "loop until", _
                       "for", "for each") Then
                ' we can't render temporary pre-assignments in contexts which accept
                ' only a bool expression, but we can comment out the problem assignments
                EmitCode(VBWarning.GetRemarkText(Nothing, VB6WarningID.TempVariablePreAssignments, CodeIndentLevel), preAssignOutput)

            Else
                ' insert the pre-assignments before the current statement
                EmitCode(preAssignOutput)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the text with the initializations of temporary variables stored 
    ''' in the current symbol
    ''' </summary>
    Private Function GetTemporaryVariablePreAssignmentsCS() As String

        ' exit if no temporary variable must be initialized
        If ProjectItem.TemporaryVariablePreAssignments.Length = 0 Then Return ""

        ' Reading the pending text also consumes it: it is reset so that each statement emits only
        ' its own temporaries.
        Dim preAssignOutput As String = ProjectItem.TemporaryVariablePreAssignments

        ' we read the collected text and reset the stack for the next statement
        ProjectItem.TemporaryVariablePreAssignments = ""

        ' make sure that at least one newline is generated
        If Not preAssignOutput.EndsWith(vbNewLine) Then preAssignOutput &= vbNewLine

        ' A trailing newline is guaranteed, so "x = 1;" becomes "x = 1;" plus vbNewLine and
        ' following code starts on its own line.
        Return preAssignOutput

    End Function

    ''' <summary>
    ''' Adds the text with the de-initializations of temporary variables stored 
    ''' in the current symbol
    ''' </summary>
    Private Sub EmitTemporaryVariablePostAssignmentsCS(ByVal keyword As String)

        ' get any code to unassign temporary variables
        Dim postAssignOutput As String = GetTemporaryVariablePostAssignmentsCS()

        ' if there is some post-assignment...
        If Not String.IsNullOrEmpty(postAssignOutput) Then

            ' ...make sure that we are in regular On Mode...
            If OutputMode <> MigrationMode.On Then Return
            ' As with the pre-assignments, the post-assignment text has already been consumed by
            ' this point, so returning here discards it.
            If IgnoreNextStatement Then Return
            If RemarkMethodBody Then Return

            ' ...and that the assignment code can be rendered here
            If IsAnyOf(keyword, "if", "if§", "elseif", "while", "do while", "do until", "loop while", "loop until", _
                       "for", "for each", "select case", "on goto", "on gosub") Then
                ' invalid insertion points: emit the code as a remark with a warning
                EmitCode(VBWarning.GetRemarkText(Nothing, VB6WarningID.TempVariablePostAssignments, CodeIndentLevel), postAssignOutput)

            Else
                ' After these keywords the next line emitted would open a block or branch. Code
                ' placed there would not run on every path, which is why those keywords take the
                ' remark branch above.
                EmitCode(postAssignOutput)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the text with the de-initializations of temporary variables stored 
    ''' in the current symbol
    ''' </summary>
    Private Function GetTemporaryVariablePostAssignmentsCS() As String

        ' exit if no temporary variable must be de-initialized
        If ProjectItem.TemporaryVariablePostAssignments.Length = 0 Then Return ""

        ' Same consume-and-reset rule as the pre-assignments: the post-assignments belong only to
        ' the statement just generated.
        Dim postAssignOutput As String = ProjectItem.TemporaryVariablePostAssignments

        ' we read the collected text and reset the stack for the next statement
        ProjectItem.TemporaryVariablePostAssignments = ""

        ' make sure that at least one newline is generated
        If Not postAssignOutput.EndsWith(vbNewLine) Then postAssignOutput &= vbNewLine

        Return postAssignOutput

    End Function

#End Region

#Region "VBtoCS-added code cleanup"

    ''' <summary>
    ''' Do some final patches to a method prologue text, replacing VB6Variant parameters
    ''' of event handlers of library controls with Object parameters
    ''' </summary>
    ''' <param name="text">The original method prologue text</param>
    Private Function FixEventSignatureCS(ByVal text As String) As String

        ' most frequent cases are filtered here to speed up the code
        If Not text.Contains(" Handles ") OrElse Not text.Contains("VB6Variant") Then Return text

        ' fix syntax error for parameter declared as VB6Variant in method with Handles clause (#5995)
        Dim handlesMatch As Match = Regex.Match(text, "\bHandles\s+(?<ctrl>\w+)\.(?<event>\w+)")
        ' Only the first "Handles ctrl.event" clause is examined. Without a dotted control.event
        ' pair the text is returned unchanged.
        If Not handlesMatch.Success Then Return text

        ' find the control
        Dim ctrlSym As VBSymbol = ProjectItem.FindSymbol(handlesMatch.Groups("ctrl").Value, Nothing, False, Nothing, "")
        ' Each failed lookup leaves the prologue exactly as it was, so the rewrite happens only
        ' for resolved library controls.
        If ctrlSym Is Nothing Then Return text

        ' get the control type
        Dim ctrlType As VBSymbol = ctrlSym.TypeSymbol
        If ctrlType Is Nothing Then Return text

        ' make sure that the type was resolved to a Type variable
        Dim netType As Type = TryCast(ctrlType.Value, Type)
        ' Only a resolved System.Type exposes an assembly. The test that follows accepts
        ' DorteTia.VBLibrary, DorteTia.VBLibraryOcx and DorteTia.VBLibraryAdodb; the trailing comma
        ' in the pattern rejects longer assembly names.
        If netType Is Nothing Then Return text

        ' make sure that the control was instanced in a DorteTia.VBLibrary or DorteTia.VBAdodb custom control
        If Not Regex.IsMatch(netType.Assembly.FullName, "^DorteTia\.VBLibrary(Ocx|Adodb)?,", RegexOptions.IgnoreCase) Then Return text

        ' now remove the "As VB6Variant" clause in the parameters
        text = Regex.Replace(text, "\s+As\s+(DorteTia\.VB6Library\.)?VB6Variant\b", " As Object", RegexOptions.IgnoreCase)

        ' return the amended text
        Return text

    End Function

    ''' <summary>
    ''' Do some final adjustments to the text generated for a statement
    ''' </summary>
    ''' <param name="outputText">The original statement text</param>
    Private Sub FixMethodCallCS(ByVal statement As VBStatement, ByRef outputText As String)
        ' if statement is a call to Sub Main, prefix it with the NetName of its module
        Dim currSymbol As VBSymbol = statement.Arguments(0).Symbol
        ' Requires at least one argument in the statement. Only an exact Name of "Main" on a Sub
        ' is rewritten.
        If currSymbol.Kind = SymbolKind.Sub AndAlso currSymbol.Name = "Main" Then
            ' The pattern is anchored at the start and keeps the leading whitespace. With a parent
            ' NetName of Program, "  Main();" becomes "  Program.Main();"; text that does not
            ' begin with Main( is untouched.
            outputText = Regex.Replace(outputText, "^(?<pre>\s*)Main\(", "${pre}" & currSymbol.ParentSymbol.NetName & ".Main(", _
                                       RegexOptions.IgnoreCase)
        End If
    End Sub

    ''' <summary>
    ''' Prefix all lines in the given text with IGNORED/EXCLUDED
    ''' </summary>
    Private Function PrefixIgnoredCS(ByVal text As String, ByVal firstStatementOfLine As Boolean, _
            Optional ByVal excludeMode As Boolean = False) As String

        Dim prefix As String = IIf(excludeMode, "// EXCLUDED: ", "// IGNORED: ")

        ' Nothing, or a statement that is not first on its line, is returned unchanged.
        If firstStatementOfLine AndAlso text IsNot Nothing Then
            Dim lines As String() = SplitLines(text)
            For i As Integer = 0 To lines.Length - 1
                ' Blank lines, and lines already marked IGNORED, EXCLUDED or UPGRADE_INFO
                ' (#0701/#0711), are skipped, so calling this again never stacks prefixes.
                If lines(i).Trim.Length > 0 _
                   AndAlso Not Regex.IsMatch(lines(i), "^[ \t]*//\s+(IGNORED: |EXCLUDED: |UPGRADE_INFO \(#(0701|0711)\))", RegexOptions.IgnoreCase) Then
                    ' The indent may mix spaces, tabs and §t tokens, and the prefix goes after it:
                    ' "§t§tx = 1;" becomes "§t§t// IGNORED: x = 1;".
                    lines(i) = Regex.Replace(lines(i), "^(?<indent>([ \t]|§t)*)(?<code>.*)$", "${indent}" & prefix & "${code}")
                End If
            Next
            ' Lines are rejoined with vbNewLine whatever separators the input had.
            text = String.Join(vbNewLine, lines)
        End If

        Return text

    End Function

#End Region

#Region "If...Goto optimization"

    ''' <summary>
    ''' Generates a combined If for use in if...goto cluster optimization
    ''' </summary>
    ''' <param name="statements">The statement collection</param>
    ''' <param name="formatMask">The mask to convert each argument to a bool condition</param>
    ''' <param name="bodyLevel">Number of elements to process</param>
    ''' <param name="ifIndexes">Index in the statement collection of each statement to combine</param>
    Private Function GenerateMergeIfsCodeCS(ByVal statements As List(Of VBStatement), ByVal formatMask As String, _
            ByVal bodyLevel As Integer, ByVal ifIndexes() As Integer) As String

        ' initialize the if statement
        Dim outputText As String = "if ("

        ' append every condition
        For i As Integer = 1 To bodyLevel
            ' ifIndexes is read from index 1 to bodyLevel, so element 0 is never used here. The
            ' conditions are joined with && in statement order, and short-circuiting keeps VB's
            ' left-to-right test order.
            If i > 1 Then outputText &= " && "
            ' For example, two conditions a and b with mask "(§0)" give "if ((a) && (b))".
            outputText &= FormatCode(formatMask, ConvertExpressionCS(statements(ifIndexes(i)).Arguments(0), ArgumentKind.Value, Nothing, ""))
        Next i

        ' complete the string (still lacking the block start here)
        outputText &= ")"

        ' No opening brace is added; the caller appends the block start.
        Return outputText

    End Function

#End Region

#Region "Code block handling"

    ''' <summary>
    ''' Process the start of a code block (sub, function, property)
    ''' </summary>
    Private Sub ProcessCodeBlockStartCS(ByVal currSymbol As VBSymbol, ByRef outputText As String, _
                                        ByRef delimiter As String, Optional ByVal retTypeName As String = Nothing)

        ' reset all counters and labels
        ReturnLabelCount = 0
        ' The generator keeps its state across methods, so every per-method counter and flag is
        ' reset here. A value left over would leak into the next method's output.
        SkipLabelCount = 0
        OnGotoCount = 0
        MethodEpilogueCode = ""
        InsideSingleLineIf = False
        MethodMustCleanup = False
        MethodUsesTryCatch = False
        LabelPrefix = ""
        ' push the current symbol on the stack
        ProjectItem.PushSymbol(currSymbol, False)
        ' reset the "unreachable code" flags
        StartOfUnreachableCode = False
        InsideUnreachableCode = False
        ' reset the History of possible StringBuilder variables
        StringBuilderCandidates.Clear()
        ' clear the "current code block has been removed" flag
        CurrentBlockRemoveMode = MigrationMode.Off
        ' clear the existing generated labels
        GeneratedLabels.Clear()

        ' reset the exit code 
        MethodExitCode = ""

        ' reset the state of VB constructs that have no direct C# equivalent
        WithVariablesCount = 0
        ' The On Error switches are recomputed further down from this method's own info, so
        ' earlier values never carry over.
        SwitchVariablesCount = 0
        WaitingForFirstCase = False
        ForceOnErrorGotoToTryCatch = False
        ConvertOnErrorResumeNextToLambdas = False
        InsideIgnoreError = False

        ' The stacks are emptied so that an unbalanced previous method cannot leave entries
        ' behind.
        SelectCaseStack.Clear()
        ForeachVariables.Clear()
        LoopStatementKeyword.Clear()

        ' init local vars
        Dim isPropertySet As Boolean
        Dim procInfo As VBProcedure

        ' code for additional local variables which must be initialized 
        ' to their natural state in a method
        Dim localVarInit As String = ""

        ' reset the list of temporary variables
        ProjectItem.TemporaryVariablePreAssignments = ""
        ' Temporary variable numbering restarts from zero in each method.
        ProjectItem.TemporaryVariableCount = 0

        ' reset the Array of goto labels if necessary
        ExitLoopPendingLabels = New Integer(100) {}

        ' make sure that the last line of the method prologue ends with a newline
        If outputText Is Nothing Then outputText = ""
        ' The prologue must end with a newline before "{" is appended, so the brace always sits on
        ' its own line.
        If Not outputText.EndsWith(vbNewLine) Then outputText &= vbNewLine
        outputText &= FormatCode("{§n")

        ' don't insert code in the outer block
        delimiter = Nothing

        ' insert the code that set error to unreachable in unused methods
        Dim unusedWarning As String = GetUnusedMemberWarning(currSymbol, Nothing, False, CurrentBlockRemoveMode)
        ' Text declaring a protected override skips the unused-member warning; an override is
        ' reached through its base type rather than by direct calls.
        If Not outputText.Contains("protected override ") Then
            outputText = unusedWarning & outputText
            ' generate the warning as commented code when in On mode
            If CurrentBlockRemoveMode = MigrationMode.On Then
                ' In On mode the warning is also written to the current builder at the current
                ' indent.
                AppendCode(CodeBuilder, CodeIndentLevel, unusedWarning)
            End If
        End If

        ' check also the whole property if we entered the method body
        If currSymbol.IsKindOf(SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then
            GetUnusedMemberWarning(currSymbol.ParentSymbol, Nothing, False, CurrentBlockRemoveMode)
        End If

        Dim procSetSymbol As VBSymbol = Nothing
        ' A non-null procSetSymbol means the property has both Let and Set procedures. That blocks
        ' try-catch below and makes try-finally depend on both procedures.
        If currSymbol.Kind = SymbolKind.PropertyLet Then
            ' get the PropertySet method paired to the current PropertyLet
            procSetSymbol = ProjectItem.Properties(currSymbol.ParentSymbol.Name).SetSymbol
        ElseIf currSymbol.Kind = SymbolKind.PropertySet Then
            ' get the PropertyLet method paired to the current PropertySet
            procSetSymbol = ProjectItem.Properties(currSymbol.ParentSymbol.Name).LetSymbol
        End If

        ' get info about the procedure being processed
        procInfo = ProjectItem.GetProcInfo(currSymbol)

        ' assume no Gosubs
        isPropertySet = False

        ' get the exclusive list of local variables for this procedure
        CreateForEachExclusiveVariableList(currSymbol, procInfo)

        If CurrentBlockRemoveMode = MigrationMode.Off Then

            ' now check if the method has gosubs
            If procInfo.HasGosubs AndAlso Not procInfo.HasResumes AndAlso _
               currSymbol.GetBooleanPragma("convertgosubs", False) Then
                ' reset this flag and check if any gosub caller can be converted to an extracted method
                procInfo.HasGosubs = False

                ' check all gosub entries to see if they can be converted to a method call
                For Each labInfo As LabelInfo In procInfo.LabelInfos
                    ' Every label is updated before any is read in the second pass.
                    labInfo.UpdateCanBeConvertedToMethod()
                Next

                ' second pass: check all gosub entries to see if they can be converted to a method call
                For Each labInfo As LabelInfo In procInfo.LabelInfos
                    ' HasGosubs was cleared above and is restored by the first gosub target that
                    ' cannot become a method.
                    If Not labInfo.IsGosubTarget Then
                        ' ignore non-gosub targets
                    ElseIf labInfo.CanBeConvertedToMethod Then
                        ' we must emit a separate method for this gosub label
                        Dim suffix As String = ""
                        If currSymbol.Kind = SymbolKind.PropertyLet Then suffix = "_Let"
                        If currSymbol.Kind = SymbolKind.PropertySet Then suffix = "_Set"
                        ' Sub Foo with label Retry in a Property Let gives "Gosub_Foo_Retry_Let".
                        ' The suffix separates the Let and Set procedures, which share the
                        ' property name.
                        labInfo.MethodName = FormatCode("Gosub_§0_§1§2", currSymbol.Name, labInfo.Name, suffix)
                        ' Setting isPropertySet makes GeneratePendingLocalSymbolsCS run further
                        ' down.
                        isPropertySet = True
                    Else
                        ' GosubInfo cannot be converted: restore the HasGosubs flag in the procInfo
                        procInfo.HasGosubs = True
                    End If
                Next
            End If

        End If

        ' check if this method still has gosubs
        If procInfo.HasGosubs Then
            ' disable the TryCatch method if the method has Gosubs
            procInfo.CanUseTryCatch = False
        End If

        ' Type symbols never get a try-catch conversion.
        If currSymbol.Kind <> SymbolKind.Type Then
            ' check whether we are generating protected code
            If Not String.IsNullOrEmpty(procInfo.OnErrorLabel) OrElse procInfo.HasOnErrorResumeNext Then
                If currSymbol.GetBooleanPragma("usetrycatch", True) Then
                    ' A method with On Error Resume Next is excluded from the try-catch conversion
                    ' here.
                    If procInfo.HasOnErrorResumeNext Then
                        ' we haven't complete handling of On Error Resume Next inside try/catch block
                        procInfo.CanUseTryCatch = False
                    End If
                    ' A paired Let/Set procedure keeps CanUseTryCatch from turning into
                    ' MethodUsesTryCatch.
                    If procInfo.CanUseTryCatch AndAlso procSetSymbol Is Nothing Then
                        ' methods without a paired property procedure can migrate the On Error to try-catch
                        MethodUsesTryCatch = True
                    ElseIf currSymbol.Kind <> SymbolKind.PropertySet _
                            AndAlso Not currSymbol.GetCSharpOption("ConvertOnErrorGoto") _
                            AndAlso Not currSymbol.GetCSharpOption("ConvertOnErrorResumeNext") Then
                        ' warn when converting On Error GoTo to try-catch
                        AppendWarning(VB6WarningID.OnErrorGotoConvertedToTryCatch)
                    End If
                End If
            End If
        End If

        ' check whether we are migrating On Error GoTo
        If Not String.IsNullOrEmpty(procInfo.OnErrorLabel) AndAlso Not procInfo.CanUseTryCatch _
                AndAlso currSymbol.GetCSharpOption("ConvertOnErrorGoto") Then
            ' C# method that cannot be migrated using the On Error To <label>
            ForceOnErrorGotoToTryCatch = True
        End If

        ' check whether we are migrating On Error Resume Next
        If currSymbol.GetCSharpOption("ConvertOnErrorResumeNext") Then
            ' use lambdas if the method contains On Error Resume Next
            ConvertOnErrorResumeNextToLambdas = procInfo.HasOnErrorResumeNext
        End If

        ' check if variables initialization is required
        If ForceOnErrorGotoToTryCatch OrElse ConvertOnErrorResumeNextToLambdas Then
            ' Both error conversions need the pending local symbols declared, through the same
            ' flag set for extracted gosubs.
            isPropertySet = True
        End If

        ' check for ConvertUserControlToInherits if we are about to modify the GotFocus/LostFocus methods
        ' (#8019)
        If ProjectItem.RendersAsUserControl _
                AndAlso Regex.IsMatch(outputText, "\bvoid (UserControl|UserDocument|PropertyPage)_(GotFocus|LostFocus)\(\)\s*$", _
                                      RegexOptions.IgnoreCase) Then

            ' WinForms doesn't give a hook for this task, so we replace it with a call to BaseClass.
            ' it doesn't work exactly in the same way, but it is still better than nothing
            localVarInit &= FormatCode("§tif ( base.HasFocusableChildControls() ) return;§n")
        End If

        ' check if gosubs are present
        If procInfo.HasGosubs Then
            ' add the code required to manage gosubs
            localVarInit &= FormatCode("§tSystem.Collections.Generic.Stack<int> §0 = new System.Collections.Generic.Stack<int>();§n", returnStackName)
        End If

        ' check if a return variable must be set to the symbol name of the function
        Dim returnSymbol As VBSymbol = currSymbol.GetReturnSymbol()
        ' The return variable is always named _retValue, and ProcessCodeBlockEndCS ends every
        ' Function and PropertyGet with "return _retValue;".
        If returnSymbol IsNot Nothing Then
            ' assign a conventional name to the return variable
            returnSymbol.NetName = ReturnVariableName
            ' create the declaration for the return symbol
            localVarInit &= GenerateReturnVariableCS(currSymbol, retTypeName)
        End If

        ' assign all uninitialized local vars 
        For Each localSym As VBSymbol In currSymbol.GetLocalSymbols(True)

            ' skip the variables that are explicitely Dimmed in a For Each loop
            If ForEachExclusiveVariables.Contains(localSym.Name.ToLower) Then Continue For

            ' intialize such array to an empty array
            localVarInit &= VBWarning.GetRemarkText(currSymbol, VB6WarningID.UninitializedLocalVariable, 1, localSym.Name)
            ' Arrays start as null; other locals take their type's default value. Both are
            ' registered for cleanup when the scope exits.
            If localSym.IsArray Then
                Dim elemTypeName As String = ConvertSymbolTypeCS(localSym, False, False, False, True)
                localVarInit &= ConvertSymbolCS(localSym, "§t", False) & " = null; " & vbNewLine
                ' register it as a variable to be set to Nothing when exiting its scope
                procInfo.AddGeneratedVariable(localSym)
            Else
                Dim text As String = FormatCode(ConvertSymbolCS(localSym, "§t", False))
                Dim initValue As String = localSym.GetDefaultValueCS(text, False, Converter)
                localVarInit &= FormatCode("§0 = §1;§n", text, initValue)
                ' register it as a variable to be set to Nothing when exiting its scope
                procInfo.AddGeneratedVariable(localSym)
            End If

        Next

        ' check whether we must set variables to Nothing when exiting the scope
        If MethodUsesTryCatch OrElse ForceOnErrorGotoToTryCatch Then
            ' the try-catch approach already tests for this situation (see below).
            If currSymbol.RequiresVariablesCleanUp Then MethodMustCleanup = True
        ElseIf currSymbol.RequiresVariablesCleanUp AndAlso _
               currSymbol.Kind <> SymbolKind.Type Then
            ' we are interested here in the series of local variables which must be cleaned up
            ' when exiting from this scope: use try-finally if both this method and its paired
            ' property procedure (if any) can use it
            Dim usesTryFinally As Boolean = procInfo.CanUseTryFinally AndAlso _
                                            ((procSetSymbol Is Nothing) OrElse _
                                             ProjectItem.GetProcInfo(procSetSymbol).CanUseTryFinally)

            If usesTryFinally Then
                ' Any Try-Finally block must cleanup its own disposable variables at end
                ' and in the error handler
                MethodMustCleanup = True
                ' add any disposable variable to the list of generated variables (so it can be cleaned up)
                ' and set it to Nothing at start of method
                For Each childSym As VBSymbol In currSymbol.GetDisposableChildren(False)
                    ' Disposable variables are declared before the try so that the finally block
                    ' can reach them.
                    localVarInit &= ConvertSymbolCS(childSym, "§t", False) & ";§n"
                    procInfo.AddGeneratedVariable(childSym)
                    ' make sure that this variable is not excluded from being initialized in a For-each loop
                    If ForEachExclusiveVariables.Contains(childSym.Name.ToLower) Then ForEachExclusiveVariables.Remove(childSym.Name.ToLower)
                Next
                ' This try is closed by the "}" and finally emitted in ProcessCodeBlockEndCS when
                ' MethodMustCleanup is set.
                localVarInit &= "§ttry§n{§n"
            Else
                ' put a warning if this method isn't eligible for the Try-Finally pattern
                ' (excluded master-detail properties and types migrated as structures)
                localVarInit &= VBWarning.GetRemarkText(currSymbol, VB6WarningID.VariableCleanupDisabled, CodeIndentLevel)
            End If

        End If

        ' add all pending variable initialization
        If isPropertySet Then localVarInit &= GeneratePendingLocalSymbolsCS(currSymbol)

        ' add the try statement for On Error Goto handlers
        If ForceOnErrorGotoToTryCatch Then localVarInit &= "§ntry§n{§n"

        ' mark the whole method as unconvertible for whatever reason:
        ' no change of IgnoreNextStatement is allowed to force this block to be rendered/ignored
        If OutputMode = MigrationMode.Remarks _
           OrElse CurrentBlockRemoveMode = MigrationMode.Remarks _
           OrElse currSymbol.GetOption("RemarkMethodBody") Then
            ' Only localVarInit is prefixed; the prologue already in outputText stays active.
            localVarInit = PrefixIgnored(localVarInit, True, True)
        End If

        ' add the converted code for this code block
        outputText &= localVarInit

    End Sub

    ''' <summary>
    ''' Create the for each exclusive variable list if OptimizeAvoidForEach is set
    ''' </summary>
    Private Sub CreateForEachExclusiveVariableList(ByVal currSymbol As VBSymbol, ByVal procInfo As VBProcedure)

        ' reset the For Each exclusive variable list
        ForEachExclusiveVariables.Clear()

        ' quit immediately if no optimization is requested
        If Not currSymbol.GetCSharpOption("OptimizeForEach") Then Return

        ' start at the first statement of the method
        Dim tmpIndex As Integer = procInfo.StatIndex

        ' get the list of possible “for each” local variables in the whole method body
        For i As Integer = tmpIndex To ProjectItem.Statements.Count - 1
            ' First pass: collect every For Each variable from the method's first statement up to
            ' its End statement. Each name is kept once.
            Dim tmpStatement As VBStatement = ProjectItem.Statements(i)

            ' look for the next "for each" if any
            Select Case tmpStatement.Keyword
                Case "for each"
                    ' Names are compared in lower case throughout, matching the IgnoreCase regex
                    ' used below.
                    Dim varName As String = tmpStatement.Arguments(0).Symbol.Name.ToLower

                    ' update the list of optimizable variables
                    If Not ForEachExclusiveVariables.Contains(varName) Then
                        ForEachExclusiveVariables.Add(varName)
                    End If

                Case "end sub", "end function", "end property"
                    ' exit the method immediately
                    Exit For

            End Select

        Next

        ' if there are no candidate variables no optimization is possible
        If ForEachExclusiveVariables.Count = 0 Then Return

        ' now check the variable occurrences in all the other loops
        Dim forEachStack As New Stack(Of String)
        ' Builds a single case-insensitive alternation. For candidates "item" and "ctl" the
        ' pattern is \b(item|ctl)\b.
        Dim varRegex As New Regex("\b(" & String.Join("|", ForEachExclusiveVariables.ToArray) & ")\b", RegexOptions.IgnoreCase)

        ' check all statements in this method
        For i As Integer = procInfo.StatIndex To ProjectItem.Statements.Count - 1

            Dim statement As VBStatement = ProjectItem.Statements(i)

            Select Case statement.Keyword

                ' One pop for each comma-separated variable: "Next i, j" pops two entries and a
                ' bare "Next" pops one. Every For and For Each pushes exactly one entry, so the
                ' counts stay balanced for well-formed loops.
                Case "next"
                    ' remove as many items as variables declared here
                    For k As Integer = 1 To statement.CodeText.Split(","c).Length
                        forEachStack.Pop()
                    Next

                ' Names that appear in declarations, remarks and control markers do not count as
                ' uses.
                Case "dim", "redim", "", "rem", "excluded§", "ignored§", "remarked§", "pragma§"
                    ' ignore empty, rem, and control statements

                Case "end sub", "end function", "end property"
                    ' exit the method immediately
                    Exit For

                ' The For Each variable is pushed before its own header is scanned, so its
                ' appearance in the header does not disqualify it. A plain For pushes an empty
                ' placeholder so that its Next pops the right number of entries.
                Case Else
                    ' check if the variable is used uninitialized
                    If statement.Keyword = "for each" Then
                        ' a local “for each” variable is a new variable that must be excluded
                        ' from future check until the corresponding next statement
                        forEachStack.Push(statement.Arguments(0).Symbol.Name.ToLower)
                    ElseIf statement.Keyword = "for" Then
                        ' push a dummy element
                        forEachStack.Push("")
                    End If

                    ' check for each single occurrence of a "for each" variable
                    For Each varMatch As Match In varRegex.Matches(statement.CodeTextSingleLine)
                        Dim varName As String = varMatch.Value.ToLower

                        ' see if the variable is used outside its own For Each loop
                        If Not forEachStack.Contains(varName) AndAlso ForEachExclusiveVariables.Contains(varName) Then
                            ' the variable doesn't qualify: remove it and quit if nothing remains
                            ForEachExclusiveVariables.Remove(varName)
                            ' Exit For leaves only the match loop; the statement loop still runs
                            ' to the end of the method.
                            If ForEachExclusiveVariables.Count = 0 Then Exit For
                        End If
                    Next
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Process the end of a code block (sub, function, property)
    ''' </summary>
    Private Sub ProcessCodeBlockEndCS(ByVal currSymbol As VBSymbol, Optional ByRef separateMethods As String = "")

        ' add a Return statement to any Function epilogue (#4055)
        If currSymbol.IsKindOf(SymbolKind.Function, SymbolKind.PropertyGet) Then
            ' Functions and PropertyGet always return _retValue here. For them any epilogue
            ' follows this return, so no extra "return;" is emitted.
            EmitCode("return §0;§n", ReturnVariableName)
        End If

        ' add any method exit code not already added (#6453) if not required
        ' for variable cleanup
        If MethodExitCode.Length > 0 AndAlso Not MethodMustCleanup Then EmitCode("§0§n", MethodExitCode)

        ' process the end of separate methods
        ProcessEndOfSeparateMethodCS(currSymbol)

        ' (re-)set the output for separate methods
        separateMethods = SeparateMethodCodeBuilder.ToString
        ' The builder is emptied so that the next method starts without separate-method text.
        SeparateMethodCodeBuilder.Length = 0

        ' verify if the method body must be rendered as remarks
        If CurrentBlockRemoveMode = MigrationMode.Remarks Then separateMethods = PrefixIgnored(separateMethods, True, True)

        ' add return code if necessary
        MethodEpilogueCode &= GenerateSupportCodeForReturnCS()
        If MethodEpilogueCode.Length > 0 Then
            ' Non-functions need an explicit return so that execution does not fall into the
            ' epilogue code.
            If Not currSymbol.IsKindOf(SymbolKind.Function, SymbolKind.PropertyGet) Then EmitCode("return;§n")
            EmitCode("§n§0§n", MethodEpilogueCode)
        End If

        If MethodUsesTryCatch Then
            ' check whether the method contains an On Error Resume Next statement
            Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(currSymbol)
            If procInfo IsNot Nothing AndAlso procInfo.HasOnErrorResumeNext Then
                ' The catch body swallows the error: this pairs the method's try with an empty
                ' catch.
                EmitCode("}§ncatch§n{§t// Do nothing if an error occurs.§n")

                ' add any method exit code not already added (#7923) if not required
                ' for variable cleanup
                If MethodExitCode.Length > 0 AndAlso Not MethodMustCleanup Then EmitCode("§t§0§n", MethodExitCode)

                EmitCode("}§n")
            End If
        End If

        ' check if it is required to set variables to Nothing when exiting the method scope
        If MethodMustCleanup Then
            ' close the try block and open the finally block
            EmitCode("}§nfinally§n{§n§t// Clean up all disposable variables§n")

            ' generate the code to set each variable to Nothing (#3622)
            EmitCode(GenerateSetNothingCodeCS(currSymbol, 1))

            ' add any method exit code if required for variable cleanup
            If MethodExitCode.Length > 0 Then EmitCode("§t§0§n", MethodExitCode)

            ' close the begin-finally block
            EmitCode("}§n")
        ElseIf MethodUsesTryCatch OrElse ForceOnErrorGotoToTryCatch Then
            ' close the try-catch block
            EmitCode("}§n")
        End If

        ' decrease the indentation for the closing delimiter
        CodeIndentLevel -= 1

        ' add end of block delimiter
        EmitCode("}§n")
        ' The closing brace is emitted one level out, then the level is restored for the caller.
        CodeIndentLevel += 1

        ' pop the current symbol
        ProjectItem.PopSymbol()

        ' reset the current epilogue (must be done here, not in PopSymbol)
        MethodEpilogueCode = ""

    End Sub

    ''' <summary>
    ''' Builds the GoSub return dispatcher: it jumps back to the return point taken from the return
    ''' stack.
    ''' </summary>
    Private Function GenerateSupportCodeForReturnCS() As String

        ' exit if no return labels
        If ReturnLabelCount = 0 Then Return ""

        Dim returnOutput As String
        ' EmitCode writes to CodeBuilder, so a scratch builder collects the dispatcher text. The
        ' original builder must be restored afterwards.
        Dim originalCodeBuilder As StringBuilder = CodeBuilder
        CodeBuilder = New StringBuilder

        EmitCode("§0§1:§nswitch ( §h.GetReturnLabel(§2) )§n{§n", LabelPrefix, returnHandlerName, returnStackName)
        For i As Integer = 1 To ReturnLabelCount
            Dim tmpLabel As String = LabelPrefix & returnLabelName & i.ToString
            ' Only labels emitted in On mode get a case, so other return points reach the default
            ' throw. With two labels and no prefix the first case reads "case 1: goto
            ' ReturnLabel_1;".
            If GeneratedLabels.ContainsKey(tmpLabel) AndAlso GeneratedLabels(tmpLabel) = MigrationMode.On Then
                EmitCode("§tcase §0: goto §1;§n", i, tmpLabel)
            End If
        Next i
        EmitCode("§tdefault: throw new Exception();§n")
        EmitCode("}§n")

        ' restore the original code builder
        returnOutput = CodeBuilder.ToString
        CodeBuilder = originalCodeBuilder

        ' reset the label count in case this is called to generated a separate method
        ReturnLabelCount = 0

        Return returnOutput

    End Function

    ''' <summary>
    ''' Process the end of a separate method and return the separate method code generated so far
    ''' </summary>
    Private Sub ProcessEndOfSeparateMethodCS(ByVal currSymbol As VBSymbol)

        ' check if a separate method is open (only in the separate method builder)
        Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(currSymbol)
        ' The separate method is closed only while its own builder is current. The brace must be
        ' emitted before the builder switch, or it would land in the main method.
        If procInfo.OpenLabel IsNot Nothing AndAlso CodeBuilder Is SeparateMethodCodeBuilder Then
            ' first close the Method
            EmitCode("}§n§n")

            ' then set the original builders
            SetCodeBuilder(SaveCodeBuilder, 1)
            ' SaveCodeBuilder is cleared once it has been restored, so it cannot be restored
            ' twice.
            SaveCodeBuilder = Nothing
        End If

        ' the separate method is now closing, so reset the flag
        procInfo.OpenLabel = Nothing

    End Sub

#End Region

End Class
