Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary

Partial Public Class CodeGenerator

    ''' <summary>
    ''' Converts the statement at statIndex, emits it with its warnings, and updates the
    ''' unreachable-code flags, indentation and code block stack. The C# path replaces all of this.
    ''' </summary>
    Private Sub ConvertStatementCore(ByVal statements As List(Of VBStatement), ByRef statIndex As Integer)

        If TranslateHelpers.UseCSharp Then
            ConvertStatementCoreCS(statements, statIndex)
            Exit Sub
        End If

        Dim statement As VBStatement = statements(statIndex)
        Dim keyword As String = statement.Keyword
        Dim text As String = statement.CodeText
        Dim delimiter As String = statement.Delimiter
        Dim remarkLineEnd As String = ""

        Dim isFirstStatement As Boolean = True

        ' check whether the current statement is the first on the line
        ' and adjust the end of the remarked statement accordingly
        If statIndex > 0 AndAlso statements(statIndex - 1).Delimiter <> Chr(13) + Chr(10) Then
            isFirstStatement = False
        End If

        ' methodSymbol is the symbol of the enclosing block, which End statements rely on.
        ' methodParentSymbol is the first symbol declared by this statement and stays Nothing when
        ' it declares none.
        Dim methodSymbol As VBSymbol = ProjectItem.PeekSymbol
        Dim methodParentSymbol As VBSymbol = Nothing
        If statement.HasSymbols Then methodParentSymbol = statement.Symbols(0)
        Dim convertedText As String = Nothing

        ' The keyword is rewritten before ConvertKeyword runs, so convertedKeyword reflects the
        ' Function form. End Property has no symbols of its own, so the enclosing block symbol is
        ' tested instead.
        If keyword = "property get" AndAlso methodParentSymbol.TestModifiers(SymbolModifiers.Enumerator) Then
            ' Handle Property Get with _NewEnum attribute
            ' This is translated to a GetEnumerator method in .NET, so it's
            ' converted to a Function.
            methodParentSymbol.Kind = SymbolKind.Function
            keyword = "function"
        ElseIf keyword = "end property" AndAlso methodSymbol.TestModifiers(SymbolModifiers.Enumerator) Then
            ' Handle End Property for a Property Get with _NewEnum attribute
            text = "End Function"
            keyword = "end function"
        End If

        ' The trailing space lets the keyword be concatenated directly before a name, e.g. "Static
        ' " + "x As Integer".
        Dim convertedKeyword As String = TranslateHelpers.ConvertKeyword(keyword) & " "

        Select Case keyword

            ' Returning early skips the unreachable-code tracking, the indentation changes, the
            ' code block stack update and the reset of LastReplaceStatementText for this
            ' statement.
            Case "pragma§"

                ' handle an ivbpragma comment
                convertedText = ProcessPragma(statement.CodeText, methodSymbol)
                ' return if no code needs to be generated as a result of the pragma
                If IgnoreNextStatement Then Exit Sub

            Case "excluded§"

                ' do not render this code at all

            Case "ignored§"

                ' do not convert the statement text but do not include the
                ' statement inside an unrefenced label block
                If statIndex > 0 AndAlso statements(statIndex - 1).Keyword <> "ignored§" Then
                    AppendWarning(VB6WarningID.IgnoredStatement)
                End If

                convertedText = statement.CodeText

            Case "remarked§"

                ' a statement or code block already remarked by the user
                convertedText = PrefixIgnored(statement.CodeTextSingleLine, isFirstStatement, False)

            Case "" ' when inside a private symbol

                convertedText = statement.CodeText

            Case "rem", "'" ' the apostrophe symbol can be used as a keyword

                ' Each line continuation inside a comment becomes a separate comment line that
                ' keeps its indentation. For example, "' a _" plus CRLF plus "    b" becomes "'
                ' a", CRLF, "    ' b".
                convertedText = Regex.Replace(statement.CodeText, "\s+_\s*\r\n(?<tabs>\s*)", vbNewLine + "${tabs}' ")
                ' In VB.NET a leading ''' starts an XML documentation comment, so "'''abc" is
                ' rewritten as "'' abc".
                If convertedText.StartsWith("'''") AndAlso methodSymbol.GetBooleanPragma("fixremarks", True) Then convertedText = "'' " + convertedText.Substring(3)
                convertedText = OutputCode.UnescapeString(convertedText)
                ' Uncomment mode strips one leading apostrophe, turning remarked code back into
                ' live code.
                If OutputMode = MigrationMode.Uncomment AndAlso convertedText.StartsWith("'") Then
                    convertedText = convertedText.Substring(1)
                End If

            Case "#const"
                convertedText = statement.CodeText
                Dim macroAffected As Boolean = False
                Dim macroExpression As String = VBArgument.EvaluateAndRender(methodParentSymbol.Value.ToString, ProjectItem, ArgumentKind.CompilerDirective, macroAffected)

                ' The directive text is kept verbatim unless evaluation changed it. The warning
                ' then carries the original text.
                If macroAffected Then
                    ' Emit a warning if the macro value has been changed because of unsupported operands
                    convertedText = OutputCode.FormatCode("#Const §0 = §1", methodParentSymbol.NetName, macroExpression)
                    AppendWarning(VB6WarningID.UnsupportedMacroExpression, statement.CodeText)
                End If

            Case "#if", "#elseif"
                convertedText = statement.CodeText
                Dim macroAffected As Boolean = False
                Dim macroExpression As String = VBArgument.EvaluateAndRender(statement.ArgumentText, ProjectItem, ArgumentKind.CompilerDirective, macroAffected)

                If macroAffected Then
                    ' Emit a warning if the macro expression has been changed because of unsupported operands
                    convertedText = OutputCode.FormatCode("§0 §1 Then", TranslateHelpers.ConvertKeyword(keyword), macroExpression)
                    AppendWarning(VB6WarningID.UnsupportedMacroExpression, statement.ArgumentText)
                End If

            Case "implements"

                ' skip this keyword

            Case "label§"

                Dim labelName As String = statement.GetLabelName
                Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(methodSymbol)
                Dim labelInfo As LabelInfo = procInfo.GetLabelInfo(labelName)
                convertedText = ConvertLabel(labelName) + ":"

                ' A label with a MethodName becomes its own Private Sub, and output is redirected
                ' to SeparateMethodCodeBuilder. Return compares CodeBuilder with SaveCodeBuilder
                ' to tell it is inside such a method.
                If labelInfo.MethodName.Length > 0 Then
                    ' handle the start of a separated method body
                    procInfo.OpenLabel = labelInfo
                    SaveCodeBuilder = CodeBuilder
                    SetCodeBuilder(SeparateMethodCodeBuilder, 1)
                    convertedText = OutputCode.FormatCode("Private Sub §0(§1)", labelInfo.MethodName, labelInfo.GetParametersText(Me))

                    ' On Error applies per procedure in VB.NET, so the separated method repeats
                    ' Resume Next.
                    If procInfo.HasOnErrorResumeNext Then
                        convertedText += OutputCode.FormatCode("§n§tOn Error Resume Next")
                    End If
                Else
                    ' handle the case of an error block when Try/Catch blocks are used

                    If MethodUsesTryCatch AndAlso Functions.EqualStrings(procInfo.OnErrorLabel, labelName) Then
                        convertedText = OutputCode.FormatCode("Catch _ex As Exception§n§0", PrefixIgnored(statement.CodeText, isFirstStatement, False))
                    End If
                End If

                ' A label always ends its output line, even when followed by a colon in the
                ' source.
                delimiter = vbNewLine

            Case "enum"
                Dim scopeText As String = methodParentSymbol.ScopeText

                ' Private enums are emitted with Friend scope.
                If methodParentSymbol.Scope = SymbolScope.Private Then
                    scopeText = VBSymbol.GetScopeText(SymbolScope.Friend)
                End If

                convertedText = GenerateCustomAttributes(methodParentSymbol, False) +
                    GenerateComCompatibilityAttribute(methodParentSymbol, False, False) +
                    GenerateVB6ObjectAttr(methodParentSymbol) +
                    OutputCode.FormatCode("§0§1Enum §2", GenerateDescriptionText(methodParentSymbol.Name), scopeText, methodParentSymbol.NetName)

                ProcessCodeBlockStart(methodParentSymbol, convertedText, delimiter)

            Case "enumitem§"
                convertedText = GenerateCustomAttributes(methodParentSymbol, False) + TranslateHelpers.RenameEnum(methodParentSymbol.NetName)

                If statement.Arguments.Count > 0 Then
                    convertedText += " = " + ConvertExpression(statement.Arguments(0), ArgumentKind.Scalar, False)
                End If

            Case "end enum"
                convertedText = text
                ProcessCodeBlockEnd(methodSymbol, "")

                ' Public UDTs are rendered as Friend structures unless
                ' the project is rendered as a DLL

            Case "type"
                Dim scopeText As String = methodParentSymbol.ScopeText

                If methodParentSymbol.Scope = SymbolScope.Public AndAlso Not Project.RenderAsDll Then
                    scopeText = VBSymbol.GetScopeText(SymbolScope.Friend)
                ElseIf methodParentSymbol.Scope = SymbolScope.Private Then
                    scopeText = VBSymbol.GetScopeText(SymbolScope.Friend)
                End If

                Dim structName As String = ConvertSymbolType(methodParentSymbol, True, False, True)

                convertedText = GenerateCustomAttributes(methodParentSymbol, False) +
                    GenerateComCompatibilityAttribute(methodParentSymbol, False, False) +
                    GenerateVB6ObjectAttr(methodParentSymbol) +
                    OutputCode.FormatCode("§0§1Structure §2§n", GenerateDescriptionText(methodParentSymbol.Name), scopeText, structName)

                ' Add an Implements IDisposable statement when appropriate
                If methodParentSymbol.IsDisposable Then
                    convertedText += OutputCode.FormatCode("§tImplements IDisposable§n")
                End If

                ' Emit an Implements ICloneable statement if required
                If methodParentSymbol.IsUDTRequiringCloning(ProjectItem) Then
                    convertedText += OutputCode.FormatCode("§tImplements ICloneable§n")
                End If

                ' Emit an Implements IVB6FileGetPut statement if required
                If methodParentSymbol.Kind = SymbolKind.Type AndAlso methodParentSymbol.TestModifiers(SymbolModifiers.RequiresGetPutSupport) Then
                    convertedText += OutputCode.FormatCode("§tImplements IVB6FileGetPut§n")
                End If

                ' The structure header already ends with a newline.
                delimiter = Nothing
                ProcessCodeBlockStart(methodParentSymbol, convertedText, delimiter)

            Case "typeitem§"
                convertedText = GenerateCustomAttributes(methodParentSymbol, False) + ConvertSymbol(methodParentSymbol, "Public ")

            Case "end type"
                convertedText = GenerateUDTInitialization(methodSymbol) + "End Structure"
                ProcessCodeBlockEnd(methodSymbol, "")

            Case "declare sub", "declare function"
                convertedText = GenerateDeclare(statement)
                delimiter = Nothing

            ' "const§" marks a constant declared inline inside a procedure. Those already emitted
            ' as local variables by an earlier pass are skipped.
            Case "const", "const§" ' the "const" keyword can be used inside functions or Type

                convertedText = ""

                For i As Integer = 0 To statement.Symbols.Count - 1
                    Dim symbol As VBSymbol = statement.Symbols(i)

                    ' Ensure that constants defined in line (not in parentheses) are emitted as local variables
                    If keyword = "const§" Then
                        Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(methodSymbol)
                        If procInfo.IsLocalVariableGenerated(symbol, True) Then
                            ' constants already converted as local variables are not rendered with the usual method
                            Continue For
                        End If
                    End If

                    PrepareConstForConversion(symbol)
                    ' Each constant carries its own terminator: a newline when the statement ended
                    ' the line, otherwise a space. The shared delimiter is therefore cleared
                    ' below.
                    Dim defaultValue As String = Functions.IIF(delimiter = vbNewLine, delimiter, " ")

                    Dim fieldCode As String = OutputCode.FormatCode("§0§1§2", methodParentSymbol.ScopeText, ConvertSymbol(symbol, convertedKeyword), defaultValue)

                    Dim unusedMemberWarning As String = GetUnusedMemberWarning(symbol, fieldCode, False, MigrationMode.Off)
                    convertedText &= unusedMemberWarning + fieldCode
                Next i

                delimiter = Nothing

            Case "public", "private", "dim", "static"
                convertedText = ""

                ' change a Dim keyword to Static when required
                If keyword = "dim" AndAlso methodSymbol.TestModifiers(SymbolModifiers.Static) Then
                    keyword = "static"
                    convertedKeyword = "Static "
                End If

                For Each symbol As VBSymbol In statement.Symbols
                    Dim defaultValue As String

                    ' Omit a Local variable when the variable has already been
                    ' created by a previous invocation of FixOptionalParameter
                    If symbol.Kind = SymbolKind.LocalVar Then
                        Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(methodSymbol)
                        If procInfo.IsLocalVariableGenerated(symbol, True) Then
                            ' variables already generated are not rendered again
                            Continue For
                        End If
                    End If

                    ' calculate the symbol's type in case it's imported
                    symbol.EvalTypeSymbol(ProjectItem)
                    text = ConvertSymbol(symbol, convertedKeyword)

                    defaultValue = "" ' the default value used to initialize the field

                    ' Static variables, UDTs, arrays, fixed strings and As New declarations never
                    ' receive an initializer here.
                    If keyword <> "static" AndAlso symbol.TypeSymbol.Kind <> SymbolKind.Type Then

                        If Not symbol.IsArray AndAlso
                           Not symbol.TestModifiers(SymbolModifiers.UseVB6FixedStringNN) AndAlso
                           Not text.Contains(" As New") Then

                            ' For class fields, a constant assigned in the Initialize method is
                            ' hoisted into the declaration. User controls are excluded.
                            If Functions.IsAnyOf(keyword, "private", "public") AndAlso
                               Not symbol.GetOption("DisableInitializeOptimization") Then

                                ' attempt to retrieve the symbol's default value from the Initialize method
                                If ProjectItem.InitializeStatementIndex >= 0 AndAlso Not ProjectItem.RendersAsUserControl Then
                                    defaultValue = FindConstantAssignment(ProjectItem.InitializeStatementIndex, symbol, True)
                                End If

                                ' Initialize the field with an empty string when its
                                ' default value is an empty string
                                If defaultValue = "" AndAlso symbol.GetDefaultValue(text, False) = """""" Then
                                    defaultValue = """"""
                                End If

                            ElseIf keyword = "dim" Then
                                ' try to locate an assignment after this statement
                                defaultValue = FindConstantAssignment(statIndex, symbol, True)

                                If defaultValue.Length = 0 Then
                                    defaultValue = symbol.GetDefaultValue(text, True)
                                End If

                                ' Mark the local variable as already generated
                                ProjectItem.GetProcInfo(methodSymbol).AddGeneratedVariable(symbol)
                            End If

                        End If

                    End If

                    ' Variant scalars without a default value are initialized to VB6Variant.Empty
                    If Not defaultValue.Length > 0 AndAlso symbol.IsVB6Variant Then

                        If Not symbol.IsArray Then
                            ' variant scalar
                            ' e.g. Public MyVariant As Variant
                            defaultValue = "VB6Variant.Empty"
                        End If
                    End If

                    '
                    ' Generate code for public fields exposed through an interface
                    '
                    If keyword = "public" AndAlso ProjectItem.GeneratesInterface AndAlso symbol.TypeSymbol.Kind <> SymbolKind.Type Then
                        ' The match runs before any " = default" is appended. The default
                        ' therefore goes onto the backing field here rather than at the ElseIf
                        ' below.
                        Dim m As Match = Regex.Match(text, "^Public\s+(?<name>\S+)\s+As\s+(?<new>New\s+)?(?<type>\S+)$", RegexOptions.IgnoreCase)
                        Dim accessorName As String = m.Groups("name").Value
                        Dim accessorType As String = m.Groups("type").Value

                        OutputCode.AppendCode(InterfaceCode, "§tProperty §0() As §1§n", accessorName, accessorType)

                        Dim privateText As String = accessorName + "_InnerField"

                        If defaultValue.Length > 0 Then defaultValue = " = " + defaultValue

                        text = VBWarning.GetRemarkText(symbol, VB6WarningID.ConvertedDataType, 0, symbol.Name) +
                               OutputCode.FormatCode("Private §0 As §1§4§nPublic Property §2() As §1 Implements §3.§2§n§tGet§n",
                                                    privateText,
                                                    accessorType,
                                                    accessorName,
                                                    TranslateHelpers.RenameIfReserved(ProjectItem.Name, False),
                                                    defaultValue)

                        ' As New becomes lazy creation in the getter instead of a New on the
                        ' field.
                        If m.Groups("new").Length > 0 Then text += OutputCode.FormatCode("§tIf §0 Is Nothing Then §0 = New §1§n", privateText, accessorType)

                        text += OutputCode.FormatCode("§t§tReturn §0§n§tEnd Get§n§tSet(ByVal value As §1)§n§t§t§0 = value§n§tEnd Set§nEnd Property§n§n", privateText, accessorType)

                    ElseIf defaultValue.Length > 0 Then
                        text += " = " + defaultValue
                    End If

                    ' properties require a double CRLF at end of text
                    If text.Contains("_InnerField") Then text += vbNewLine & vbNewLine

                    ' emit a dispid attribute for public symbols
                    If keyword = "public" Then text = GenerateDispIdAttribute(symbol, False) + text

                    ' emit a hidden attribute for hidden symbols
                    text = GenerateHiddenAttribute(symbol) + text

                    ' emit custom attributes if needed
                    text = GenerateCustomAttributes(symbol, False) + text

                    ' Several variables declared in one statement are emitted one per line.
                    If convertedText.Length > 0 Then convertedText += vbNewLine

                    Dim unusedMemberWarning As String = GetUnusedMemberWarning(symbol, text, False, MigrationMode.Off)

                    ' Emit an InferredTypeWarning if a type has been inferred
                    If ProjectItem.InferredTypes.ContainsKey(symbol) Then
                        unusedMemberWarning += VBWarning.GetRemarkText(Nothing, VB6WarningID.InferredTypeWarning, 0, symbol.NetName)
                    End If

                    convertedText &= unusedMemberWarning + text
                Next symbol

            Case "redim", "redim preserve"
                convertedText = ""

                For Each redimOpe As VBArgument In statement.Arguments

                    ' Several arrays in one ReDim are joined with ": " on one line.
                    If convertedText.Length > 0 Then convertedText &= ": "

                    Dim rightOpe As VBArgument = redimOpe.Operands(0)
                    Dim dummy As VBArgument = Nothing
                    Dim symbol As VBSymbol = rightOpe.GetRightmostOperand(dummy).Symbol
                    Dim argumentType As String = ConvertExpression(redimOpe.Operands(0), ArgumentKind.ReDim, False)
                    Dim argumentIndices() As VBArgument = redimOpe.Operands(1).Operands.ToArray

                    ' Only arrays needing no initialization and not using VB6Array map to a native
                    ' ReDim. The rest go through Redim6 or RedimPreserve6 with the array and its
                    ' indices.
                    If symbol.IsArray AndAlso
                       Not symbol.IsArrayRequiringInitialization(ProjectItem, True) AndAlso
                       Not symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then

                        If symbol.IsArray OrElse Not symbol.IsVB6Variant Then
                            Dim indices As String = ConvertIndices(symbol, False, argumentIndices)
                            convertedText &= OutputCode.FormatCode("§0§1(§2)", convertedKeyword, argumentType, indices)
                            Continue For
                        End If
                    End If

                    ' Redim a dynamic or static buffer used as fix string
                    Dim redimFuncName As String = Functions.IIF(keyword = "redim", "Redim6", "RedimPreserve6")
                    Dim indexString As String = ConvertIndices(symbol, True, argumentIndices)
                    convertedText &= OutputCode.FormatCode("§0(§1, §2)", redimFuncName, argumentType, indexString)
                Next

            Case "event"
                ' translate a Event declaration
                Dim symbolName As String = methodParentSymbol.NetName

                ' emit a hidden attribute for hidden events
                convertedText = GenerateHiddenAttribute(methodParentSymbol)

                ' Without dispatchers the event keeps its parameter list. With dispatchers it is
                ' typed by the generated delegate.
                If Not ProjectItem.GenerateEventDispatchers Then
                    convertedText += OutputCode.FormatCode("§0§1Event §2(§3)", methodParentSymbol.ScopeText, GetShadowsPrefix(symbolName), symbolName, ConvertSymbolList(methodParentSymbol.Symbols, Nothing))
                Else
                    Dim delegateName As String = ProjectItem.GetEventDelegateName(methodParentSymbol, True, False, Nothing)
                    convertedText += OutputCode.FormatCode("§0§1Event §2 As §3", methodParentSymbol.ScopeText, GetShadowsPrefix(symbolName), symbolName, delegateName)
                End If

            Case "sub", "function"
                ' check whether this is the Sub Main of a standard module
                Dim isMainMethodInStandardModule As Boolean = (methodParentSymbol.Kind = SymbolKind.Sub AndAlso
                                                               Functions.EqualStrings(methodParentSymbol.Name, "Main") AndAlso
                                                               ProjectItem.Kind = ProjectItemKind.Module)

                ' Sub Main must be public
                If isMainMethodInStandardModule Then
                    ' Sub Main of a standard module is forced public and later gets STAThread plus
                    ' the static constructor code.
                    methodParentSymbol.Scope = SymbolScope.Public
                End If

                Dim returnType As String = ""
                Dim scopeText As String = methodParentSymbol.ScopeText
                Dim netName As String = methodParentSymbol.NetName
                Dim shadowsPrefix As String = GetShadowsPrefix(netName)

                If methodParentSymbol.IsFunction Then
                    returnType = " As " + ConvertSymbolType(methodParentSymbol, False, False, False)
                ElseIf Functions.EndsWithAnyOf(netName, "_initialize_vb6", "_terminate_vb6") Then
                    ' Designer's methods must be protected overrides in Visual Basic.Net
                    If ProjectItem.HasDesigner OrElse ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
                        scopeText = "Protected Overrides "
                        ' VB.NET does not allow Shadows together with Overrides.
                        shadowsPrefix = ""
                    End If
                ElseIf (ProjectItem.Kind = ProjectItemKind.UserControl AndAlso
                        Functions.IsAnyOf(methodParentSymbol.Name, "UserControl_InitProperties", "UserControl_ReadProperties", "UserControl_WriteProperties")) OrElse
                       (ProjectItem.Kind = ProjectItemKind.UserDocument AndAlso
                        Functions.IsAnyOf(methodParentSymbol.Name, "UserDocument_InitProperties", "UserDocument_ReadProperties", "UserDocument_WriteProperties")) Then
                    ' Data persistence methods are protected overrides in .NET
                    scopeText = "Protected Overrides "
                    shadowsPrefix = ""
                    AppendWarning(VB6WarningID.PropertiesNotCompatibleWithVB6)
                End If

                ' translate this statement into a Property Get if required
                If keyword = "function" AndAlso methodParentSymbol.IsDefaultProperty Then
                    methodParentSymbol.Kind = SymbolKind.Property
                    methodParentSymbol.SetModifiers(SymbolModifiers.ReadOnly)
                    Dim dummy As String = ""
                    CheckPropertyParameters(methodParentSymbol, VB6WarningID.PropertyParameterNumberMismatch, dummy, Nothing)
                    convertedKeyword = "Default ReadOnly Property "
                End If

                ' emit a warning if the return value has been inferred
                If keyword = "function" AndAlso ProjectItem.InferredTypes.ContainsKey(methodParentSymbol.GetReturnSymbol) Then
                    AppendWarning(VB6WarningID.InferredTypeWarning, methodParentSymbol.Name)
                End If

                ' For example, "Public Function Foo(ByVal x As Integer) As String".
                convertedText = OutputCode.FormatCode("§0§1§2§3(§4)§5", scopeText, shadowsPrefix, convertedKeyword, netName, ConvertSymbolList(methodParentSymbol.Parameters, Nothing), returnType)

                ' handle well-known members
                GenerateWellKnownMember(methodParentSymbol, convertedText)
                ' check whether the method implements an interface method or handles an event
                convertedText += GenerateImplementsOrHandles(methodParentSymbol, convertedText)
                ' with event handlers the number of parameters must match
                convertedText = FixEventSignature(convertedText)

                ' emit the code for this Property Get with parameters
                If methodParentSymbol.Kind = SymbolKind.Property Then
                    convertedText += OutputCode.FormatCode("§n§t§tGet")
                End If

                ' emit an STAThread attribute if needed (Sub Main in standard modules only)
                If isMainMethodInStandardModule Then
                    convertedText = GetStaticConstructorCode(ProjectItem) + OutputCode.FormatCode("§n§n<STAThread()> _§n") + convertedText
                End If

                convertedText = GenerateDispIdAttribute(methodParentSymbol, False) + GenerateHiddenAttribute(methodParentSymbol) + convertedText
                ' prefix custom attributes and the description
                convertedText = GenerateCustomAttributes(methodParentSymbol, False) + GenerateDescriptionText(methodParentSymbol.Name) + convertedText

                ProcessCodeBlockStart(methodParentSymbol, convertedText, delimiter)

                ' emit a warning if the current method can be ignored
                If Functions.EndsWithAnyOf(netName, "_initialize_vb6") Then
                    ' special processing for Initialize event

                    If MethodCanBeIgnored(statIndex, False) Then
                        AppendWarning(VB6WarningID.UnusedMethod, methodParentSymbol.Name)

                        ' read the RemoveUnusedMembers pragma for this method
                        CurrentBlockRemoveMode = methodParentSymbol.GetEnumPragma("removeunusedmembers", MigrationMode.Off)
                    End If

                    ' HasClassInitialize stays True only when the unused Initialize is kept, i.e.
                    ' the remove mode is Off.
                    HasClassInitialize = (CurrentBlockRemoveMode = MigrationMode.Off)

                ElseIf methodParentSymbol.Name = ProjectItem.SubTerminateName AndAlso MethodCanBeIgnored(statIndex, True) Then
                    ' special processing for Terminate
                    AppendWarning(VB6WarningID.UnusedTerminateMethod, ProjectItem.SubTerminateName)
                End If

                ' generate code for fixed assignment for optional parameters
                convertedText += GenerateFixOptionalParameter(methodParentSymbol)
                ' fix methods whose ParamArray parameters need an alias
                FixedParamArrayAliasMethods(methodParentSymbol, convertedText)

            Case "end sub", "end function"
                ' translate the end of a Sub or Function

                ' end a default Property Get
                If keyword = "end function" AndAlso methodSymbol.IsDefaultProperty Then
                    text = OutputCode.FormatCode("§tEnd Get§nEnd Property")
                End If

                ProcessCodeBlockEnd(methodSymbol, remarkLineEnd)
                convertedText = text

            Case "exit sub", "exit function", "exit property"

                ' The exit follows the current method's kind rather than the source keyword. A
                ' method-level exit code, when present, runs first.
                convertedText = "Exit " + Functions.IIF(methodSymbol.IsMethod(True), methodSymbol.Kind.ToString, "Property")
                If MethodExitCode.Length > 0 Then convertedText = MethodExitCode + ": " + convertedText

            Case "property get", "property let", "property set"

                ' Property procedures are written into PropertyCodeBuilder, and the header is not
                ' emitted here. Their code is stored at End Property.
                SetCodeBuilder(PropertyCodeBuilder, -1)

                delimiter = Nothing
                ProcessCodeBlockStart(methodParentSymbol, convertedText, delimiter)

                If methodParentSymbol.Kind = SymbolKind.PropertySet AndAlso ProjectItem.Properties(methodParentSymbol.Name).LetSymbol IsNot Nothing Then
                    ' use a distinct label prefix when the property also has a Let procedure
                    LabelPrefix = "set_"
                End If

            Case "end property"

                ProcessCodeBlockEnd(methodSymbol, remarkLineEnd)
                ' register the code in the corresponding property
                Dim propData As VBPropertyData = ProjectItem.Properties(methodSymbol.Name)
                ' The trailing space keeps the stored text non-empty even for an empty body, so
                ' the accessor still counts as coded in the completeness test below.
                text = GetCodeText() + " "
                ' Drop a leading blank line from the stored body.
                text = Regex.Replace(text, "^\s+\r\n", "")

                Select Case methodSymbol.Kind
                    Case SymbolKind.PropertyGet
                        propData.GetCode = text
                    Case SymbolKind.PropertyLet
                        propData.LetCode = text
                    Case SymbolKind.PropertySet
                        propData.SetCode = text
                End Select

                SetCodeBuilder(ClassCodeBuilder, -1)

                ' The Get, Let and Set bodies arrive one End Property at a time. The combined
                ' property is emitted only when every accessor that exists has stored code, so the
                ' earlier End Property statements emit nothing.
                If (propData.GetSymbol Is Nothing OrElse propData.GetCode.Length > 0) AndAlso
                   (propData.LetSymbol Is Nothing OrElse propData.LetCode.Length > 0) AndAlso
                   (propData.SetSymbol Is Nothing OrElse propData.SetCode.Length > 0) Then
                    ' output the full property only if the get, let and set have been already coded
                    convertedText = GeneratePropertyCode(propData)
                End If

            Case "with"
                ' handle a With block
                text = ConvertExpression(statement.Arguments(0), ArgumentKind.Object, False)
                convertedText = "With " + text
                ' WithStack and WithTextStack are pushed and popped in pairs and must stay
                ' balanced. A nested "With .Child" inside "With obj" is stored as "obj.Child".
                ProjectItem.WithStack.Push(statement.Arguments(0))

                If text.StartsWith(".") Then
                    text = ProjectItem.WithTextStack.Peek + text
                End If
                ProjectItem.WithTextStack.Push(text)

            Case "end with"
                ' close a With block
                ProjectItem.WithStack.Pop()
                ProjectItem.WithTextStack.Pop()
                convertedText = text

            Case "goto"
                convertedText = "GoTo " + ConvertLabel(statement.ArgumentText)

            Case "gosub"
                ' handle a Gosub call
                Dim labelName As String = statement.ArgumentText
                Dim labelInfo As LabelInfo = ProjectItem.GetProcInfo(methodSymbol).GetLabelInfo(labelName)

                If labelInfo.MethodName.Length > 0 Then
                    convertedText = OutputCode.FormatCode("§0(§1)", labelInfo.MethodName, labelInfo.GetArgumentsText(Me))
                Else
                    convertedText = ConvertGosub(statIndex, ConvertLabel(labelName), True, Nothing)
                    delimiter = Nothing
                End If

            Case "on goto"
                convertedText = ConvertOnGosub(statIndex, False)
                delimiter = Nothing
            Case "on gosub"
                convertedText = ConvertOnGosub(statIndex, True)
                delimiter = Nothing

            Case "return"
                Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(methodSymbol)

                ' At the top block level of a separated GoSub method, Return closes that method.
                ' Deeper inside a block it becomes Exit Sub.
                If procInfo.OpenLabel IsNot Nothing AndAlso CodeBuilder IsNot SaveCodeBuilder Then
                    ' handle the end of a separate method
                    If ProjectItem.CodeBlockStack.Count = 0 Then
                        ProcessEndOfSeparateMethod(methodSymbol)
                    Else
                        ' exit the separate method when inside a code block
                        convertedText = "Exit Sub"
                    End If
                ElseIf procInfo.HasGosubs Then
                    ' jump to the return handler of the GoSub emulation
                    convertedText = OutputCode.FormatCode("GoTo §0§1", LabelPrefix, returnHandlerName)
                Else
                    AppendWarning(VB6WarningID.InvalidReturnStatement)
                    ' A Return without GoSub emulation raises error 3 at runtime.
                    convertedText = "Err.Raise(3)"
                End If

            Case "on error"
                ' translate an On Error statement
                Dim m As Match = Regex.Match(statement.CodeText, "\bOn\s+(Local\s+)?Error\s+(?<key>\S+)\s+(?<label>\S+)", RegexOptions.IgnoreCase)
                Dim key As String = m.Groups("key").Value
                Dim label As String = m.Groups("label").Value

                ' Resume, Next, 0 and -1 are not label names and are kept as written.
                If Not Functions.IsAnyOf(label, "resume", "next", "0", "-1") Then
                    ' change the target label only if it's a reference to a label
                    label = ConvertLabel(label)
                End If

                convertedText = OutputCode.FormatCode("On Error §0 §1", key, label)

                If MethodUsesTryCatch Then
                    ' With Try/Catch, the pending local declarations are emitted ahead of Try, and
                    ' the On Error line is kept only as a remark.
                    convertedText = GeneratePendingLocalSymbols(methodSymbol)
                    convertedText += "§tTry§n" + PrefixIgnored(statement.CodeText, isFirstStatement, False)
                End If

            Case "resume"
                ' translate a Resume statement
                Dim m As Match = Regex.Match(statement.CodeText, "\bResume\s+(?<label>\S+)", RegexOptions.IgnoreCase)
                Dim label As String = m.Groups("label").Value

                ' A bare Resume leaves the label empty, and Resume Next is kept as is.
                If Not Functions.IsAnyOf(label, "Next", "") Then
                    ' change the target label only if it's a reference to a label
                    label = ConvertLabel(label)
                End If

                convertedText = "Resume " + label
                If MethodUsesTryCatch Then convertedText = "GoTo " + label

            Case "let", "let§", "set"
                '
                ' check for Set and Let assignments
                '
                Dim symbol As VBSymbol = statement.Arguments(0).Symbol
                Dim assignKind As ArgumentKind = Functions.IIF(keyword = "set", ArgumentKind.Object, ArgumentKind.Scalar)
                convertedText = ConvertAssignment(statement, assignKind, "§0 = §1")

                If TranslateHelpers.UsesSetDefaultMember(convertedText) Then
                    ' nothing to do here since assignment has been change to method calls

                ElseIf symbol.TestModifiers(SymbolModifiers.ReturnVariable) AndAlso
                    Not InsideSingleLineIf Then
                    ' Assignments to the function name followed by an Exit or End
                    ' statement are changed to Return
                    Dim isNextStatementIndex As Boolean = False
                    Dim nextStatIndex As Integer = ProjectItem.FindNextExecutableStatementIndex(statIndex, InsideSingleLineIf, True, isNextStatementIndex)
                    Dim nextKeyword As String = statements(nextStatIndex).Keyword

                    If Functions.IsAnyOf(nextKeyword, "exit function", "end function", "exit property", "end property") Then
                        ' Drop everything up to the first "=" and emit a Return. For example, "Foo
                        ' = x + 1" becomes "Return x + 1".
                        convertedText = Regex.Replace(convertedText, "^.+?=\s*", "Return ")

                        If MethodExitCode.Length > 0 Then convertedText = MethodExitCode + ": " + convertedText

                        ' Handle the special CloneArray6 converted function
                        If statement.Arguments(1).Symbol.Kind = SymbolKind.LocalVar AndAlso convertedText.Contains("CloneArray6(") Then
                            ' A local array returned directly needs no copy, so "Return
                            ' CloneArray6(arr)" becomes "Return arr".
                            convertedText = Regex.Replace(convertedText, "\bCloneArray6\((?<arg>.+?)\)\s*$", "${arg}")
                        End If

                        ' Remark a following Exit keyword in case the current statement
                        ' does not follow a one-line If
                        If Not isNextStatementIndex AndAlso nextKeyword.StartsWith("exit ") Then
                            ' The Exit that follows a converted Return is turned into "excluded§".
                            ' It then emits nothing and, being in the neutral list below, does not
                            ' disturb the unreachable-code flags.
                            statements(nextStatIndex).Keyword = "excluded§"
                        End If
                    End If

                ElseIf keyword <> "set" Then
                    RefactorAssignment(convertedText, statement)
                End If

                ' detect string concatenations inside loops,
                ' which are candidates for StringBuilder6
                If convertedText IsNot Nothing AndAlso
                   symbol.TypeName = "String" AndAlso
                   symbol.EvalAssumedTypeSymbol(ProjectItem).FullName = "String" AndAlso
                   Regex.IsMatch(convertedText, "^\s*(?<var>\w+)\s*(&=|\+=|=\s*\k<var>\s+[+&]\s+)") AndAlso
                   (ProjectItem.CodeBlockStack.Contains("next") OrElse
                    ProjectItem.CodeBlockStack.Contains("loop")) AndAlso
                   Not StringBuilderCandidates.Contains(symbol) Then

                    ' suggest StringBuilder6 unless a SetType pragma already uses it
                    If Not symbol.GetTextPragma("settype", "String").Contains("StringBuilder6") Then
                        AppendWarning(VB6WarningID.StringBuilderCandidate, symbol.NetName)
                    End If
                    StringBuilderCandidates.Add(symbol)
                End If

            Case "lset"
                ' translate a LSet statement
                convertedText = ConvertAssignment(statement, ArgumentKind.Scalar, "LSet6(§0, §1)")

                If statement.Arguments.Count >= 2 AndAlso
                   statement.Arguments(0).Symbol.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso
                    statement.Arguments(0).Symbol.TypeSymbol.Kind = SymbolKind.Type Then
                    AppendWarning(VB6WarningID.UnsupportedLSet)
                End If

            Case "rset"
                ' translate a RSet statement
                convertedText = ConvertAssignment(statement, ArgumentKind.Scalar, "RSet6(§0, §1)")

            Case "if", "if§"
                ' translate a If statement
                convertedText = OutputCode.FormatCode("If §0 Then", ConvertExpression(statement.Arguments(0), ArgumentKind.Scalar, False))

                ' Colon separators are dropped after Then.
                If delimiter.IndexOf(":"c) >= 0 Then delimiter = delimiter.Replace(":", "")

                MergeNestedIfs(convertedText, statements, statIndex)

            Case "elseif"
                ' translate a ElseIf statement
                convertedText = OutputCode.FormatCode("ElseIf §0 Then", ConvertExpression(statement.Arguments(0), ArgumentKind.Scalar, False))

                ' ElseIf ends its line unless a comment follows, which stays on the same line.
                If delimiter <> vbNewLine AndAlso statements(statIndex + 1).Keyword <> "rem" Then delimiter = vbNewLine

            Case "else"
                ' translate a Else statement
                delimiter = delimiter.Replace(":", "")
                convertedText = "Else"

            Case "while", "do while", "do until", "loop while", "loop until", "select case"
                ' translate statements followed by a condition or an expression
                convertedText = OutputCode.FormatCode("§0§1", convertedKeyword, ConvertExpression(statement.Arguments(0), ArgumentKind.Scalar, False))

            Case "case"
                '
                ' convert a Case statement
                '
                Dim tokens As String() = statement.GetTokens(False)
                ' Index 0 is the Case keyword. An empty token marks the end of the token list.
                Dim statTokenIndex As Integer = 1
                convertedText = "Case "

                For Each arg As VBArgument In statement.Arguments

                    ' An expression can be preceded by one or more ranged operators (Is < > <= >=)
                    While Functions.IsAnyOf(tokens(statTokenIndex), "Is", "=", "<>", "<", "<=", ">", ">=")
                        convertedText &= tokens(statTokenIndex) + " "
                        statTokenIndex += 1
                    End While

                    ' now convert the expression
                    convertedText += ConvertExpression(arg, ArgumentKind.Scalar, False)

                    ' and eventually add a To or , keyword
                    statTokenIndex = ParseHelpers.FindToken(tokens, statTokenIndex, ",", "To", "")

                    ' "To" needs a leading space while "," does not. For example, "Case Is > 5, 10
                    ' To 20" is rebuilt token by token.
                    If tokens(statTokenIndex).Length > 0 Then
                        If Functions.EqualStrings(tokens(statTokenIndex), "To") Then convertedText &= " "
                        convertedText &= tokens(statTokenIndex) + " "
                        statTokenIndex += 1
                    End If
                Next arg

            Case "call"
                ' translate a Call statement
                convertedText = OutputCode.FormatCode("§0§1", convertedKeyword, ConvertExpression(statement.Arguments(0), ArgumentKind.Object, False))
                FixMethodCall(statement, convertedText)

            Case "call§"

                ' translate a method invocation without the Call keyword
                convertedText = ConvertExpression(statement.Arguments(0), ArgumentKind.Object, False)
                FixMethodCall(statement, convertedText)

            Case "raiseevent"
                ' translate a RaiseEvent statement
                Dim eventSymbol As VBSymbol = statement.Arguments(0).Symbol

                If Not ProjectItem.GenerateEventDispatchers Then
                    convertedText = OutputCode.FormatCode("RaiseEvent §0", ConvertExpression(statement.Arguments(0), ArgumentKind.RaiseEvent, False))

                    ' RaiseEvent without arguments still needs empty parentheses.
                    If Not convertedText.EndsWith(")") Then
                        convertedText += "()"
                    End If

                Else
                    Dim argsText As String = ""

                    For Each arg As VBArgument In statement.Arguments(0).Operands
                        ' Every argument is prefixed with ", " to follow the event name. For
                        ' example, "Changed a, b" becomes Raise(Me, "Changed", a, b) on the
                        ' dispatcher.
                        argsText &= ", " + ConvertExpression(arg, ArgumentKind.Scalar, False)
                    Next

                    Dim delegateName As String = ProjectItem.GetEventDelegateName(eventSymbol, True, False, Nothing)
                    Dim dispatcherName As String = delegateName.Replace("EventHandler", "EventDispatcher")

                    convertedText = OutputCode.FormatCode("§0.Raise(Me, ""§1""§2)", dispatcherName, eventSymbol.NetName, argsText)
                End If

            Case "wend"
                ' translate a Wend statement
                convertedText = "End While"

            Case "for"
                ' translate a For statement
                Dim tokens As String() = ConvertExpressions(statement, ArgumentKind.Scalar)
                Dim declaration As String = "For §0 = §1 To §2"

                ' Four tokens mean the loop has a Step clause.
                If tokens.Length = 4 Then declaration &= " Step §3"

                Dim prefix As String = ""
                Dim defaultMemberName As String = TranslateHelpers.GetDefaultMemberArgument(tokens(0))

                ' A default-member or Date counter loops on a Double alias, and the first body
                ' line copies it back. For example, d_Alias As Double, then "d =
                ' DoubleToDate6(d_Alias)".
                If defaultMemberName IsNot Nothing Then
                    tokens(0) = defaultMemberName + "_Alias As Double"
                    prefix = OutputCode.FormatCode("§n§t§0 = §0_Alias", defaultMemberName)

                ElseIf statement.Arguments(0).GetTypeName(ProjectItem, Nothing) = "Date" Then
                    defaultMemberName = tokens(0)
                    tokens(0) = defaultMemberName + "_Alias As Double"
                    Dim counterSymbol As New VBSymbol(tokens(0), SymbolKind.LocalVar, Nothing, GetType(Double))
                    ' The bounds are converted for assignment to a Double counter.
                    tokens(1) = Converter.ConvertAssignmentValue(tokens(1), ArgumentKind.Scalar, statement.Arguments(1), counterSymbol, Nothing)
                    tokens(2) = Converter.ConvertAssignmentValue(tokens(2), ArgumentKind.Scalar, statement.Arguments(2), counterSymbol, Nothing)
                    prefix = OutputCode.FormatCode("§n§t§0 = DoubleToDate6(§0_Alias)", defaultMemberName)
                End If

                convertedText = OutputCode.FormatCode(declaration, tokens) + prefix

            Case "for each"
                ' translate a For Each statement
                Dim tokens As String() = ConvertExpressions(statement, ArgumentKind.Object)
                Dim newPrefix As String = ""
                Dim iterSymbol As VBSymbol = statement.Arguments(0).Symbol

                Dim match As Match = Regex.Match(tokens(0), "^AutoNew6\((?<var>.+?)\)")

                If match.Success Then
                    ' use the variable without the AutoNew6 wrapper
                    tokens(0) = match.Groups("var").Value
                ElseIf iterSymbol.IsVariant AndAlso iterSymbol.IsVB6Variant Then
                    tokens(0) = iterSymbol.Name + "_Alias As Object"
                    newPrefix = OutputCode.FormatCode("§n§t§0 = CVar6(§0_Alias)", iterSymbol.Name)
                End If

                Dim collectionSymbol As VBSymbol = statement.Arguments(1).Symbol
                Dim declaration As String = "For Each §0 In §1"

                ' Multi-dimensional arrays warn unless they use VB6Array. Forms and user controls
                ' iterate their Controls6 collection.
                If collectionSymbol.ArrayRank > 1 AndAlso
                   Not collectionSymbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
                    AppendWarning(VB6WarningID.ForEachUnsupportedArray)
                ElseIf collectionSymbol.EvalTypeSymbol(ProjectItem) IsNot Nothing Then
                    If collectionSymbol.TypeSymbol.Kind = SymbolKind.Form OrElse
                       collectionSymbol.TypeSymbol.Kind = SymbolKind.UserControl OrElse
                       Functions.IsAnyOf(collectionSymbol.TypeSymbol.Name, "Form", "MdiForm", "UserControl") Then
                        ' iterate over the controls of a form or a user control
                        declaration += ".Controls6"
                    End If
                End If

                convertedText = OutputCode.FormatCode(declaration, tokens) + newPrefix

            Case "end"

                ' translate End statement
                ' terminate the program immediately
                convertedText = "ApplicationExit6(): End"

            Case "stop"

                ' break the current execution
                convertedText = "Debugger.Break()"

            Case "error"
                ' translate a Error statement
                If Functions.EqualStrings(statement.CodeText.Trim(), "Error.Clear") Then
                    convertedText = "Err.Clear"
                Else
                    convertedText = ConvertFormatExpressions("Err.Raise(§0)", statement, ArgumentKind.Scalar)
                End If

            Case "name"
                ' handle a Name statement
                convertedText = ConvertFormatExpressions("VB.Rename(§0, §1)", statement, ArgumentKind.Scalar)

            Case "open"
                ' handle a Open statement
                Dim tokens As String() = ConvertExpressions(statement, ArgumentKind.Scalar)
                convertedText = OutputCode.FormatCode("FileOpen6(§4, §0, OpenMode.§1, OpenAccess.§2, OpenShare.§3, §5)", tokens)

            Case "close"
                ' handle a Close statement
                Dim fileNumber As String = ConvertFormatExpressions("{all}", statement, ArgumentKind.Scalar)

                ' MissingValue6 means no file number was given, so FileClose6 is emitted with no
                ' argument.
                If fileNumber = "MissingValue6" Then fileNumber = ""
                convertedText = OutputCode.FormatCode("FileClose6(§0)", fileNumber)

            Case "lock", "unlock"
                ' translate Lock and Unlock statement
                convertedText = OutputCode.FormatCode("File§06", convertedKeyword.TrimEnd) + ConvertFormatExpressions("({all})", statement, ArgumentKind.Scalar)

            Case "input"
                ' translate a Input statement
                Dim tokens As String() = ConvertExpressions(statement, ArgumentKind.Input)

                ' tokens(0) is the file number, and each target variable gets its own FileInput6
                ' call.
                For i As Integer = 1 To tokens.Length - 1
                    If i > 1 Then convertedText &= ": "
                    convertedText &= OutputCode.FormatCode("FileInput6(§0, §1)", tokens(0), tokens(i))
                Next

            Case "line input"
                ' translate a Line Input statement
                Dim tokens As String() = ConvertExpressions(statement, ArgumentKind.Input)
                Dim dummy As VBArgument = Nothing

                ' A fixed-string target is assigned through its value suffix.
                If statement.Arguments(1).GetRightmostOperand(dummy).Symbol.IsFixedString Then
                    TranslateHelpers.AppendValueSuffix(tokens(1))
                End If

                convertedText = OutputCode.FormatCode("§1 = FileLineInput6(§0)", tokens)

            Case "get", "put"
                ' translate a Get or Put statement
                Dim firstArg As VBArgument = statement.Arguments(0)
                Dim dummy As VBArgument = Nothing
                convertedText = ConvertExpression(firstArg, ArgumentKind.Scalar, False)

                ' if the second operand is a fixed string don't use its Value property
                If firstArg.Operands.Count >= 2 AndAlso firstArg.Operands(1).GetRightmostOperand(dummy).Symbol.IsFixedString Then
                    convertedText = convertedText.Replace(".Value", "")
                Else
                    ' remove the DateToDouble6 conversions
                    convertedText = Regex.Replace(convertedText, "\bDateToDouble6\((?<var>.+?)\)", "${var}",
                                                  RegexOptions.IgnoreCase)
                End If

            Case "width"
                ' translate a Width statement
                convertedText = ConvertFormatExpressions("FileWidth6({all})", statement, ArgumentKind.Scalar)

            Case "erase"
                ' translate a Erase statement
                For Each arg As VBArgument In statement.Arguments
                    If Not String.IsNullOrEmpty(convertedText) Then convertedText &= ": "
                    Dim dummy As VBArgument = Nothing
                    Dim symbol As VBSymbol = arg.GetRightmostOperand(dummy).Symbol
                    ' Static arrays are cleared with ClearArray6, and other arrays go through
                    ' Erase6.
                    convertedText &= Functions.IIF(symbol.IsStaticArray, "ClearArray6(", "Erase6(") + ConvertExpression(arg, ArgumentKind.Scalar, False) + ")"

                    If arg.Symbol.Kind = SymbolKind.Parameter Then
                        ' explicitly warn the user if the argument is a parameter
                        AppendWarning(VB6WarningID.UnsupportedValueForRefParam, arg.Symbol.Name)
                    End If
                Next

            Case "load", "unload"
                ' translate a Load or Unload statement
                Dim firstArg As VBArgument = statement.Arguments(0)
                Dim dummy As VBArgument = Nothing
                convertedText = ConvertExpression(firstArg, ArgumentKind.Object, False)

                Dim rightmostOpe As VBSymbol = firstArg.GetRightmostOperand(dummy).Symbol

                ' The keyword's method is inserted before the last "(" of a control array element.
                If rightmostOpe.IsControlArray Then
                    ' special syntax for a control array element
                    Dim index As Integer = ParseHelpers.FindLastCharIndex(convertedText, "("c)
                    convertedText = OutputCode.FormatCode("§0.§1§2", convertedText.Substring(0, index), TranslateHelpers.ConvertKeyword(keyword), convertedText.Substring(index))
                Else
                    convertedText = OutputCode.FormatCode("§06(§1)", TranslateHelpers.ConvertKeyword(keyword), convertedText)
                End If

            Case "next"
                convertedText = "Next"
                Dim tokens As String() = statement.CodeText.Split(","c)

                ' "Next i, j" closes two loops. Each extra variable adds ": Next" and one extra
                ' outdent.
                For i As Integer = 1 To tokens.Length - 1
                    convertedText += ": Next"
                    CodeIndentLevel -= 1
                Next

            Case "end if", "#end if"
                convertedText = TranslateHelpers.ConvertKeyword(keyword)

            Case Else
                convertedText = text

        End Select

        ' update the flags used to remove unreachable code
        Select Case keyword

            Case "if§"
                InsideSingleLineIf = True

            ' A jump marks only the start; the following statement is what becomes unreachable.
            Case "goto", "return", "resume", "exit sub", "exit function", "exit property", "end", "exit for", "exit do"

                If Not InsideUnreachableCode Then StartOfUnreachableCode = True

            Case "", "rem", "pragma§", "excluded§", "remarked§", "ignored§"
                ' do not modify startOfUnreachableCode/insideUnreachableCode

            Case "label§"
                ' a label has been reached
                Dim labelName As String = statement.GetLabelName
                Dim labelInfo As LabelInfo = ProjectItem.GetProcInfo(methodSymbol).GetLabelInfo(labelName)

                ' Only a referenced label can be reached by a jump, so only it makes code
                ' reachable again.
                If labelInfo.IsReferenced Then
                    ' reset any unreachable code flag when a referenced label is reached
                    StartOfUnreachableCode = False
                    InsideUnreachableCode = False
                ElseIf StartOfUnreachableCode Then
                    ' an unreferenced label doesn't make the code reachable again
                    InsideUnreachableCode = True
                End If

            Case "elseif", "else", "end if", "case", "case else", "end select", "next", "loop", "loop while", "loop until", "wend", "end with"
                ' reset unreachable code when end of an If/Select/loop block is reached
                If StartOfUnreachableCode OrElse InsideUnreachableCode AndAlso UnreachableCodeStackDepth >= ProjectItem.CodeBlockStack.Count Then
                    StartOfUnreachableCode = False
                    InsideUnreachableCode = False
                End If

            Case "end sub", "end function", "end property"
                ' reset unreachable code inside a method
                StartOfUnreachableCode = False
                InsideUnreachableCode = False

            Case "let", "let§", "set"
                ' an assignment inside a function could be a return
                If Not InsideUnreachableCode AndAlso
                   convertedText IsNot Nothing AndAlso
                    convertedText.TrimStart.StartsWith("Return ") Then

                    StartOfUnreachableCode = True

                ElseIf StartOfUnreachableCode AndAlso Not InsideUnreachableCode Then
                    InsideUnreachableCode = True
                End If

            Case Else
                ' handle all other statements
                If StartOfUnreachableCode AndAlso Not InsideUnreachableCode Then InsideUnreachableCode = True
        End Select

        '
        ' warn about default members that haven't been called
        '
        Do While NeedGetDefaultMember.Count > 0
            Dim varName As String = NeedGetDefaultMember(0)
            If Not convertedText.Contains(TranslateHelpers.WrapGetDefaultMember(varName)) Then AppendWarning(VB6WarningID.DefaultMemberNotCalled, varName)
            ' Remove every occurrence of the name so it is warned about once.
            Do
                NeedGetDefaultMember.Remove(varName)
            Loop Until NeedGetDefaultMember.IndexOf(varName) < 0
        Loop

        ' The list is drained after each statement so entries never carry over.
        While NeedSetDefaultMember.Count > 0
            AppendWarning(VB6WarningID.DefaultMemberNotCalled, NeedSetDefaultMember(0))
            NeedSetDefaultMember.RemoveAt(0)
        End While

        If InsideUnreachableCode Then

            Dim unreachableCodeMode As MigrationMode = methodSymbol.GetEnumPragma("removeunreachablecode", MigrationMode.Off)

            If StartOfUnreachableCode Then
                If unreachableCodeMode = MigrationMode.Off Then
                    AppendWarning(VB6WarningID.UnreachableCode)
                Else
                    ' discard the pending warnings of the code being removed or remarked
                    PendingWarnings.Length = 0
                    AppendWarning(VB6WarningID.RemoveUnreachableCode)
                End If

                StartOfUnreachableCode = False
                ' Record the block depth where the unreachable run began; the block-end reset
                ' above compares against it.
                UnreachableCodeStackDepth = ProjectItem.CodeBlockStack.Count
            End If

            If unreachableCodeMode = MigrationMode.Remarks Then
                convertedText = PrefixIgnored(convertedText, isFirstStatement, True)

            ElseIf unreachableCodeMode = MigrationMode.On Then
                ' With removal On, the statement and its delimiter produce no output.
                convertedText = Nothing
                delimiter = Nothing
            End If
        End If

        ' stop remarking the method body at the end of a method
        If Functions.IsAnyOf(keyword, "end sub", "end function", "end property") Then
            ' The flag is cleared before the End line is emitted and set again below only after a
            ' header is emitted, so neither line falls under it.
            RemarkMethodBody = False
        End If

        If Not InsideSingleLineIf Then
            ' decrement indent before saving and copying the current line, for these keywords

            If Array.IndexOf(DecrementIndentKeywords, keyword) >= 0 Then
                CodeIndentLevel -= 1
                ' decrement indent one extra time to account for the body of select case
                If keyword = "end select" Then CodeIndentLevel -= 1
            End If

            ' save and copy the converted statement
            EmitPendingWarnings(convertedText)

            If convertedText IsNot Nothing Then

                ' append the statement delimiter
                If delimiter IsNot Nothing Then convertedText &= delimiter

                ' Add code into the output stream
                If Not IgnoreNextStatement Then EmitCode(convertedText)

                ' add a blank line after an End Sub/Function/Property keyword
                If Array.IndexOf(AppendBlankLineKeywords, keyword) >= 0 Then EmitCode("§n")
            End If

            ' increment indent before copying the next line, for these keywords
            If Array.IndexOf(IncrementIndentKeywords, keyword) >= 0 Then
                CodeIndentLevel += 1
                ' increment indent one extra time to account for the body of select case
                If keyword = "select case" Then CodeIndentLevel += 1
            End If

            ' reset the IgnoreNextStatement flag
            IgnoreNextStatement = False
        Else
            ' No code is emitted inside a single line If
            OutputCode.AppendCode(PendingCodeBuilder, convertedText + delimiter)

            ' emit the code text when the statement ends
            If statement.Delimiter = vbNewLine Then
                ' A jump inside a one-line If must not make the next physical line unreachable.
                StartOfUnreachableCode = False
                InsideSingleLineIf = False

                Dim simplifiedCode As String = PendingCodeBuilder.ToString
                EmitPendingWarnings(simplifiedCode)
                If Not IgnoreNextStatement Then EmitCode(simplifiedCode)
                PendingCodeBuilder.Length = 0
                IgnoreNextStatement = False
            End If
        End If

        If Not String.IsNullOrEmpty(remarkLineEnd) Then
            EmitCode(remarkLineEnd)
        End If

        ' reset the remove mode at the end of a code block
        If Functions.IsAnyOf(keyword, "end sub", "end function", "end property", "end type", "end enum") Then
            CurrentBlockRemoveMode = MigrationMode.Off

        ElseIf Functions.IsAnyOf(keyword, "sub", "function", "property get", "property let", "property set") AndAlso
               ProjectItem.PeekSymbol().GetOption("RemarkMethodBody") Then
            ' remark the method body when required
            RemarkMethodBody = True
        End If

        ' update the code block stack and generate a warning in case of unclosed code blocks
        ProjectItem.UpdateCodeBlockStack(statements, statIndex, methodSymbol, False)

        ' OutputModeScope counts down only on statements that produce text. Reaching zero restores
        ' On.
        If Not String.IsNullOrEmpty(convertedText) AndAlso
           OutputMode <> MigrationMode.On AndAlso
           OutputModeScope > 0 Then

            OutputModeScope -= 1

            If OutputModeScope = 0 Then
                OutputMode = MigrationMode.On
            End If
        End If

        ' reset the last replaced statement text
        LastReplaceStatementText = Nothing

    End Sub

End Class
