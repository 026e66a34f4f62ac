Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

    'True if we are rendering symbol definitions as a single statement, without a code block

    'number of labels that require a separate method

    'code to be appended at the end of the method

    Private Sub FixedParamArrayAliasMethods(ByVal methodSymb As VBSymbol, ByRef outputText As String)

        Dim m As Match = Regex.Match(outputText, "\bByVal ParamArray \w+\(\) As .+?\)(?<rettype>\s+As\s+\S+)?")
        If Not m.Success Then Return
        Dim paCount As Integer = Math.Min(methodSymb.GetFixParamArrayPragma(0), 20)
        If paCount = 0 Then Return
        Dim [paramArray] As VBSymbol = methodSymb.LastParameter
        ' Only a param array for which IsAssigned(False) holds gets the overload. The Finally
        ' block passes the array and the ByRef slots to SetParamArray6 even when the call throws.
        If Not [paramArray].IsAssigned(False) Then Return
        Dim newParams As String = ""
        Dim paName As String
        Dim newInitPart As String = ""
        Dim newCallPart As String
        Dim setBackPart As String
        Dim coreCall As String = ""
        For paIndex As Integer = 0 To paCount - 1
            paName = [paramArray].Name & paIndex.ToString
            If paIndex > 0 Then
                newParams &= ", "
                newInitPart &= ", "
            End If
            newParams &= FormatCode("Optional ByRef §0 As Object = Nothing", paName)
            newInitPart &= paName
        Next
        ' Everything before "ByVal ParamArray" is kept, so the header and the earlier parameters
        ' stay. The optional slots replace the param array, and then the closing parenthesis and
        ' any return type captured by the match are put back.
        newParams = FormatCode("§0§1)§2", outputText.Substring(0, m.Index), newParams, m.Groups("rettype").Value)
        newCallPart = FormatCode("Dim §0() As Object = GetParamArray6(§1)", [paramArray].Name, newInitPart)
        setBackPart = FormatCode("SetParamArray6(§0, §1) ", [paramArray].Name, newInitPart)
        ' The forwarding call passes every parameter by its NetName, ending with the param array,
        ' whose name now refers to the local array built by GetParamArray6. Functions return its
        ' result.
        For paIndex As Integer = 0 To methodSymb.ParametersCount - 1
            If paIndex > 0 Then
                coreCall &= ", "
            End If
            coreCall &= methodSymb.Parameters(paIndex).NetName
        Next
        coreCall = FormatCode("§0(§1)", methodSymb.NetName, coreCall)
        If methodSymb.Kind <> SymbolKind.Sub Then
            coreCall = "Return " & coreCall
        End If
        Dim newOutputText As String = VBWarning.GetRemarkText(Nothing, VB6WarningID.MethodWithAliasedParameter, 0, methodSymb.Name) &
                                      FormatCode("§0§n§t§1§n§tTry§n§t§t§2§n§tFinally§n§t§t§3§n§tEnd Try§nEnd §4§n§n",
                                                 newParams, newCallPart, coreCall, setBackPart, methodSymb.Kind)
        ' The overload and its warning remark are placed before the original method text, which is
        ' left unchanged.
        outputText = newOutputText & outputText

    End Sub

    Private Function FixEventSignature(ByVal text As String) As String

        If UseCSharp Then
            Return FixEventSignatureCS(text)
        End If

        ' The cheap text checks run first, and only the first Handles clause is examined.
        If Not text.Contains(" Handles ") OrElse Not text.Contains("VB6Variant") Then Return text

        Dim m As Match = Regex.Match(text, "\bHandles\s+(?<ctrl>\w+)\.(?<event>\w+)")
        If Not m.Success Then Return text

        'ottiene il control referenziato nella clause Handles
        Dim ctrlSymb As VBSymbol = ProjectItem.FindSymbol(m.Groups("ctrl").Value, Nothing, False, Nothing, "")
        If ctrlSymb Is Nothing OrElse ctrlSymb.TypeSymbol Is Nothing Then Return text
        'ottiene l'oggetto Type del control
        Dim runtimeType As Type = TryCast(ctrlSymb.TypeSymbol.Value, Type)
        If runtimeType Is Nothing Then Return text
        'controlla se è un nostro componente funge come sorgente eventi
        If Not Regex.IsMatch(runtimeType.Assembly.FullName, "^DorteTia\.VBLibrary(Ocx|Adodb)?,", RegexOptions.IgnoreCase) Then Return text
        'si tratta di uno dei nostri componenti

        'fa un solo fix: Object al posto di VB6Variant
        text = Regex.Replace(text, "\s+As\s+(DorteTia\.VB6Library\.)?VB6Variant\b", " As Object", RegexOptions.IgnoreCase)

        Return text

    End Function

    Private Sub FixMethodCall(ByVal statement As VBStatement, ByRef outputText As String)

        If UseCSharp Then
            FixMethodCallCS(statement, outputText)
            Return
        End If

        'ottiene il simbolo
        Dim targetSymb As VBSymbol = statement.Arguments(0).Symbol
        'gestisce la chiamata a Main
        If targetSymb.Kind = SymbolKind.Sub AndAlso targetSymb.Name = "Main" Then
            ' Only a Main call at the start of the text, with or without Call, is qualified with
            ' the NetName of its parent symbol.
            outputText = Regex.Replace(outputText, "^(?<pre>\s*(Call\s+)?)Main\(", "${pre}" & targetSymb.ParentSymbol.NetName & ".Main(", RegexOptions.IgnoreCase)
        End If

    End Sub

    Private Function PrefixIgnored(ByVal text As String, ByVal firstStatementOfLine As Boolean, Optional ByVal excludeMode As Boolean = False) As String

        If UseCSharp Then
            Return PrefixIgnoredCS(text, firstStatementOfLine, excludeMode)
        End If

        Dim prefix As String = Functions.IIF(Of String)(excludeMode, "' EXCLUDED: ", "' IGNORED: ")
        ' Text that does not start a line, and Nothing, is returned unchanged.
        If firstStatementOfLine AndAlso text IsNot Nothing Then
            Dim lines() As String = Functions.SplitLines(text)
            For index As Integer = 0 To lines.Length - 1
                ' Blank lines, lines already carrying an IGNORED or EXCLUDED prefix, and the two
                ' UPGRADE_INFO remarks are left alone, so applying this twice does not double the
                ' prefix.
                If lines(index).Trim.Length > 0 AndAlso Not Regex.IsMatch(lines(index), "^[ \t]*'\s+(IGNORED: |EXCLUDED: |UPGRADE_INFO \(#(0701|0711)\))", RegexOptions.IgnoreCase) Then
                    ' The prefix goes after the indent, which may include the §t placeholder:
                    ' §tDim x becomes §t' EXCLUDED: Dim x.
                    lines(index) = Regex.Replace(lines(index), "^(?<indent>([ \t]|§t)*)(?<code>.*)$", "${indent}" & prefix & "${code}")
                End If
            Next
            ' Lines are rejoined with CrLf whatever the original line breaks were.
            text = String.Join(vbCrLf, lines)
        End If

        Return text

    End Function

    Private Sub RefactorAssignment(ByRef outputText As String, ByVal statement As VBStatement)

        Dim m As Match
        'cerca l'origine
        Dim pattern As String = "^(?<elem>[^ \t=]+)\s*=\s*\k<elem>\s*(?<op>[\-\+\*\/\\\&])\s*(?<operand>[^\-\+\*\/\\&]+)$"
        ' Only a whole statement of the form x = x op y matches, where y holds no arithmetic or
        ' concatenation operator, so a = a - b + c stays as written. total = total + 1 becomes
        ' total += 1.
        m = Regex.Match(outputText, pattern)
        If m.Success Then
            'estrae la stringa a sx dell'uguale
            Dim elem As String = m.Groups("elem").Value.Trim
            Dim operator1 As String = m.Groups("op").Value
            Dim operand1 As String = m.Groups("operand").Value.Trim
            outputText = FormatCode("§0 §1= §2", elem, operator1, operand1)

            'applica il refactor degli operatori
            If UseCSharp Then
                ' In C#, adding or subtracting 1 becomes total++ or total--.
                If IsAnyOf(operator1, "+", "-") AndAlso operand1 = "1" Then
                    outputText = FormatCode("§0§1§1", elem, operator1)
                End If
            End If

            'applica il refactor di & e +
            If elem.EndsWith(".Text") AndAlso IsAnyOf(operator1, "&", "+") Then
                'ottiene l'elemento che punta ai dati
                Dim targetSymbol As VBSymbol = statement.Arguments(0).Operands(0).GetRightmostOperand(Nothing).Symbol
                ' The appended value is the second operand of the right-hand expression.
                Dim operand2Symbol As VBSymbol = statement.Arguments(1).Operands(1).GetRightmostOperand(Nothing).Symbol
                'se è una textbox, un controllo MaskEdBox, RichTextBox o un controllo MSWLess.WLText
                If IsAnyOf(targetSymbol.TypeName, "VB.TextBox", "MSMask.MaskEdBox", "RichTextLib.RichTextBox", "MSWLess.WLText") Then
                    ' With & the result is always a concatenation. With + it is one only when the
                    ' appended value is declared or assumed to be String, since + on numbers adds.
                    ' Removing the last four characters drops Text and keeps the dot, so txt.Text
                    ' &= s becomes txt.AppendText(s).
                    If operator1 = "&" OrElse IsAnyOf(operand2Symbol.TypeName, "String") OrElse IsAnyOf(operand2Symbol.EvalAssumedTypeSymbol(ProjectItem).FullName, "String") Then
                        'se il secondo operando è una stringa o l'operatore è &
                        outputText = FormatCode("§0AppendText(§1)", elem.Remove(elem.Length - 4), operand1)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Merges a chain of Ifs, where each If contains only the next one, into a single If. bodyLevel
    ''' ends as the depth of the innermost If that still qualifies; 0 or 1 means nothing is merged.
    ''' </summary>
    Private Sub MergeNestedIfs(ByRef outputText As String, ByVal statements As List(Of VBStatement), ByVal statIndex As Integer)

        Dim pragmaSymb As VBPragma = ProjectItem.PeekSymbol.SearchPragma("mergeifs")
        If pragmaSymb Is Nothing OrElse Not CBool(pragmaSymb.Arguments(0)) Then Return

        Dim mainFormatMask As String = Functions.IIF(Of String)(CBool(pragmaSymb.Arguments(1)), "(§0)", "§0")

        Dim depth As Integer = 0
        Dim bodyLevel As Integer = -1
        ' Both arrays are indexed by nesting depth starting at 1, with room for depths up to 50.
        Dim ifIndexes(50) As Integer
        Dim endifIndexes(50) As Integer
        Dim insideInlineIf As Boolean = False
        Dim inlneIfDepth As Integer = -1
        For index As Integer = statIndex To statements.Count - 1
            With statements(index)
                'legge solo la prima istruzione di ogni linea
                If insideInlineIf Then
                    ' Inside an inline If that belongs to the body, the rest of the line is
                    ' skipped; only the line break ends it.
                    If .Delimiter = vbCrLf Then
                        insideInlineIf = False
                    End If
                    Continue For
                End If
                If .IsRemarkOrEmpty(True) Then
                    'i commenti e le righe vuote non cambiano i livelli
                ElseIf .Keyword = "if" Then
                    depth += 1
                    If bodyLevel < 0 Then
                        ifIndexes(depth) = index
                    ElseIf depth <= bodyLevel Then
                        ' An If met after the body level was fixed shows that the enclosing level
                        ' holds more than one statement, so merging stops one level above it.
                        bodyLevel = depth - 1
                    End If
                ElseIf .Keyword = "if§" Then
                    'se è il primo inline if di questa
                    If bodyLevel < 0 Then
                        'aggiorna l'indice dell'inline
                        If inlneIfDepth < 0 Then
                            ' inlneIfDepth keeps the depth before the first inline If of the line,
                            ' so depth can be restored when the line ends.
                            inlneIfDepth = depth
                        End If
                        'salva il nuovo level
                        depth += 1
                        'salva l'indice
                        ifIndexes(depth) = index
                    Else
                        ' An inline If inside the body counts as an ordinary statement at this
                        ' depth.
                        If depth < bodyLevel Then bodyLevel = depth
                        'salta tutto l'if stesso è un inline if 
                        insideInlineIf = True
                    End If
                ElseIf .Keyword = "end if" Then
                    'se non trova alcuna else o elseif posizionasi subito prima dell'end corrente
                    If bodyLevel < 0 Then
                        ' An End If met before any body statement fixes the body at the current
                        ' depth.
                        bodyLevel = depth
                    End If
                    ' Only End Ifs of levels that can still be merged are recorded, so the
                    ' exclusion below never removes one that stays.
                    If depth <= bodyLevel Then
                        'salva l'indice
                        endifIndexes(depth) = index
                    End If
                    depth -= 1
                    'esce se al livello 0
                    If depth = 0 Then Exit For
                ElseIf IsAnyOf(.Keyword, "elseif", "else") Then
                    ' An Else or ElseIf gives this If a second branch, which AndAlso cannot
                    ' express, so only the levels above it can be merged.
                    If bodyLevel < 0 Then
                        bodyLevel = depth
                    End If
                    If depth <= bodyLevel Then
                        bodyLevel = depth - 1
                    End If
                Else
                    ' The first ordinary statement fixes the body depth. A later one at a
                    ' shallower depth shows an outer level with extra statements and lowers it.
                    If bodyLevel < 0 OrElse depth < bodyLevel Then
                        bodyLevel = depth
                    End If
                End If

                ' At 0 the chain is broken at the outer level. At 1 only the outer If qualifies,
                ' and there is nothing to merge.
                If bodyLevel = 0 Then Exit For
                If bodyLevel = 1 Then Return
                ' An inline If ends with its line, so at the line break depth falls back to the
                ' value saved before the first inline If.
                If .Delimiter = vbCrLf AndAlso inlneIfDepth >= 0 Then
                    depth = inlneIfDepth
                    inlneIfDepth = -1
                    If depth = 0 Then Exit For
                End If

            End With
        Next

        'se non ha trovato ifs di questo tipo, allora esce
        If bodyLevel < 2 Then Return

        'genera un nuovo outputText
        outputText = GenerateMergeIfsCode(statements, mainFormatMask, bodyLevel, ifIndexes)

        'segnala il warning
        Dim ifCount As String = bodyLevel.ToString
        ' Levels above 6 keep the numeric text in the warning.
        If bodyLevel <= 6 Then ifCount = Functions.Choose(Of String)(bodyLevel + 1, "", "", "Two", "Three", "Four", "Five", "Six")
        AppendWarning(VB6WarningID.MergeIfsDone, ifCount)

        'infine, trasforma gli altri if in plain if
        For index As Integer = 2 To bodyLevel
            'esclude l'if
            statements(ifIndexes(index)).Keyword = "excluded§"
            'esclude l'eventuale end if
            If endifIndexes(index) > 0 Then
                ' An index of 0 means no End If was recorded for this level, as for an inline If.
                statements(endifIndexes(index)).Keyword = "excluded§"
            End If
        Next

    End Sub

    Private Function GenerateMergeIfsCode(ByVal statements As List(Of VBStatement), ByVal formatMask As String, ByVal bodyLevel As Integer, ByVal ifIndexes() As Integer) As String

        If UseCSharp Then
            Return GenerateMergeIfsCodeCS(statements, formatMask, bodyLevel, ifIndexes)
        End If

        Dim retval As String = "If "
        For index As Integer = 1 To bodyLevel
            If index > 1 Then
                retval &= " AndAlso "
            End If
            ' Conditions are joined from the outermost If inward, so AndAlso tests them in the
            ' same order and stops at the same point as the nested Ifs. With parentheses, If a
            ' Then / If b Then gives If (a) AndAlso (b) Then.
            retval &= FormatCode(formatMask, ConvertExpression(statements(ifIndexes(index)).Arguments(0), ArgumentKind.Scalar, False))
        Next
        retval &= " Then"

        Return retval

    End Function

    Private Function ProcessPragma(ByVal code As String, ByVal context As VBSymbol) As String

        ' Nothing means there is no text to insert at the current position.
        Dim retval As String = Nothing

        Dim pragmaSymb As VBPragma = ProjectItem.ParsePragma(code, context, True)
        If pragmaSymb Is Nothing OrElse Not pragmaSymb.IsValid Then
            If pragmaSymb IsNot Nothing AndAlso pragmaSymb.IsDisabled Then Return Nothing
            If pragmaSymb IsNot Nothing AndAlso pragmaSymb.MinLevel > 0 Then
                'qui il pragma c'è, ma è disabilitato
                Solution.LogException(ParserMessageCategory.IncrementalParseRequired, "This pragma requires §0 Edition: §1", LicenseInfo.Current.GetEditionName(pragmaSymb.MinLevel), code)
                Return code
            End If
            'emette un warning e ignora il pragma
            Solution.LogWarning(ParserMessageCategory.IncrementalParseRequired, "Unknown or invalid pragma: §0", code)
            Return code
        End If

        'il pragma può apparire solo in file pragmas
        If pragmaSymb.CanOnlyAppearInPragmasFile Then
            Solution.LogException(ParserMessageCategory.IncrementalParseRequired, "This pragma must be included in a *.pragmas file: §0", code)
            Return Nothing
        End If

        Dim text As String
        Dim fileName As String
        Dim includeSymb As VBSymbol
        Select Case pragmaSymb.Name
            Case "addreference", "addprojectreference", "addsourcefile", "adddatafile"
                'passa al progetto
                Project.ProcessPragma(pragmaSymb, True, Nothing)

            Case "insertstatement"
                'emette il testo così com'è nella posizione corrente
                text = TranslateHelpers.Unquote(pragmaSymb.Text)
                ' Text that IsBeforeClassHeaderCode reports is not inserted here.
                If Not TranslateHelpers.IsBeforeClassHeaderCode(text) Then
                    retval = TranslateHelpers.Unquote(text)
                End If

            Case "replacestatement"
                'rimuove la linea corrente di codice e lo sostituisce
                EmitCode(TranslateHelpers.Unquote(pragmaSymb.Text) & vbCrLf)
                IgnoreNextStatement = True
                'se il codice ha una dichiarazione di una function/sub, la usa per generare la signature lato C#
                If Regex.IsMatch(pragmaSymb.Text, "\b(Sub|Function)\b", RegexOptions.IgnoreCase) Then
                    ' Only replacement text containing Sub or Function is kept in
                    ' LastReplaceStatementText.
                    LastReplaceStatementText = TranslateHelpers.Unquote(pragmaSymb.Text)
                End If

            Case "note"
                'crea un rem
                retval = TranslateHelpers.GetRemarkPrefix() & " UPGRADE NOTE: " & TranslateHelpers.Unquote(pragmaSymb.Text)

            Case "postinclude"
                'processa il contenuto come fosse nel codice post
                fileName = pragmaSymb.Arguments(0)
                retval = ParseHelpers.ProcessFileWithIncludePragmas(fileName, "postinclude", Project.FilePath)

            Case "outputmode"
                OutputMode = Functions.ParseEnum(Of MigrationMode)(pragmaSymb.Arguments(0))
                ' A scope of 0 applies the mode to the whole block. CInt throws on a non-numeric
                ' argument.
                OutputModeScope = CInt(pragmaSymb.Arguments(1))

            Case "adddisposabletype"
                'passa al progetto
                Project.ProcessPragma(pragmaSymb, True, Nothing)
                'forza la risoluzione del tipo
                includeSymb = ProjectItem.FindSymbol(pragmaSymb.Arguments(0), Nothing, True, Nothing, "")
                If includeSymb Is Nothing Then
                    'se symbol è nothing, allora si tratta di un typeName  sconosciuto, segnala un warning e basta
                    Solution.LogWarning(ParserMessageCategory.TypeDiscovered, "Unresolved type in pragma: §0", code)
                End If
        End Select

        'restituisce eventuale testo da inserire nella posizione corrente
        Return retval

    End Function

    Private Sub ProcessCodeBlockStart(ByVal currSymbol As VBSymbol, ByRef outputText As String, ByRef delimiter As String)

        'resetta le variabili di stato
        ReturnLabelCount = 0
        SkipLabelCount = 0
        OnGotoCount = 0
        MethodEpilogueCode = ""
        InsideSingleLineIf = False
        MethodMustCleanup = False
        MethodUsesTryCatch = False
        LabelPrefix = ""
        ' The symbol pushed here is popped in ProcessCodeBlockEnd; the two must stay paired.
        ProjectItem.PushSymbol(currSymbol, False)
        StartOfUnreachableCode = False
        InsideUnreachableCode = False
        StringBuilderCandidates.Clear()

        ' The remove mode is reset before GetUnusedMemberWarning receives it, and the check below
        ' reads it after that call.
        CurrentBlockRemoveMode = MigrationMode.Off

        'svuota il registro della locazione delle label per il codice corrente
        GeneratedLabels.Clear()

        'resetta le variabili di stato
        MethodExitCode = ""
        Dim headerCode As String = ""

        'va a capo alla fine dell'output corrente
        outputText = outputText & vbCrLf
        delimiter = Nothing

        'genera il codice richiesto dove definito
        Dim unusedMemberWarningText As String

        unusedMemberWarningText = GetUnusedMemberWarning(currSymbol, Nothing, False, CurrentBlockRemoveMode)
        ' Overrides methods get no unused-member warning.
        If Not outputText.Contains("Protected Overrides ") Then
            outputText = unusedMemberWarningText & outputText
            If CurrentBlockRemoveMode = MigrationMode.On Then
                OutputCode.AppendCode(CodeBuilder, CodeIndentLevel, unusedMemberWarningText)
            End If
        End If

        If currSymbol.IsKindOf(SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then
            GetUnusedMemberWarning(currSymbol.ParentSymbol, Nothing, False, CurrentBlockRemoveMode)
        End If

        'per una Let/Set ottiene la Set/Let correlata
        Dim relatedSymb As VBSymbol = Nothing
        ' When a property has both Let and Set, relatedSymb is set. Try/catch is then not used,
        ' and cleanup also depends on the other accessor allowing try/finally.
        If currSymbol.Kind = SymbolKind.PropertyLet Then
            relatedSymb = ProjectItem.Properties(currSymbol.ParentSymbol.Name).SetSymbol
        ElseIf currSymbol.Kind = SymbolKind.PropertySet Then
            relatedSymb = ProjectItem.Properties(currSymbol.ParentSymbol.Name).LetSymbol
        End If

        'ottiene i dati relativi al simbolo corrente  
        Dim procInfo As VBProcedure = Me.ProjectItem.GetProcInfo(currSymbol)

        'effettua delle verifiche preliminari per poter convertire le gosub in method
        'la prima di tutte: gosub e resume non possono coesistere al momento
        Dim getsConverted As Boolean = False
        If CurrentBlockRemoveMode = MigrationMode.Off AndAlso procInfo.HasGosubs AndAlso Not procInfo.HasResumes AndAlso currSymbol.GetBooleanPragma("convertgosubs", False) Then
            procInfo.HasGosubs = False
            'fa un primo giro solo per verificare tutte le condizioni
            For Each labelInfo As LabelInfo In procInfo.LabelInfos
                labelInfo.UpdateCanBeConvertedToMethod()
            Next
            'ora fa un secondo giro per trasformarle se possibile
            For Each labelInfo As LabelInfo In procInfo.LabelInfos
                If Not labelInfo.IsGosubTarget Then Continue For
                If labelInfo.CanBeConvertedToMethod Then
                    Dim suffix As String = ""
                    If currSymbol.Kind = SymbolKind.PropertyLet Then suffix = "_Let"
                    If currSymbol.Kind = SymbolKind.PropertySet Then suffix = "_Set"
                    ' For procedure Calc and label Retry in a Property Let, this gives
                    ' Gosub_Calc_Retry_Let. The suffix keeps the Let and Set accessors of one
                    ' property from producing the same name.
                    labelInfo.MethodName = FormatCode("Gosub_§0_§1§2", currSymbol.Name, labelInfo.Name, suffix)
                    getsConverted = True
                Else
                    procInfo.HasGosubs = True
                End If
            Next
        End If

        'gestione delle gosub di tipo ORIGINAL
        If procInfo.HasGosubs Then
            ' GoSubs left unconverted rule out try/catch for the method.
            procInfo.CanUseTryCatch = False
        End If

        'utilizza try/catch solo se non c'è un On Error Goto anche nel codice del relativo Set
        If currSymbol.Kind <> SymbolKind.Type AndAlso (Not String.IsNullOrEmpty(procInfo.OnErrorLabel) OrElse procInfo.HasOnErrorResumeNext) Then
            If currSymbol.GetBooleanPragma("usetrycatch", False) Then
                'non può usare TryCatch se ha un On Error Resume Next
                If procInfo.HasOnErrorResumeNext Then
                    Dim pragmaSymb As VBPragma = currSymbol.Pragmas.Search("usetrycatch")
                    If pragmaSymb Is Nothing OrElse procInfo.GetExecutableLinesCount > CInt(pragmaSymb.Arguments(1)) Then
                        procInfo.CanUseTryCatch = False
                    End If
                End If
                'può usare try catch sé non usa gosubs
                If procInfo.CanUseTryCatch AndAlso relatedSymb Is Nothing Then
                    'può usare try  a meno che non ci siano gosubs
                    MethodUsesTryCatch = True
                ElseIf currSymbol.Kind <> SymbolKind.PropertySet AndAlso Not currSymbol.GetCSharpOption("ConvertOnErrorGoto") Then
                    ' No warning is given for a Property Set or when ConvertOnErrorGoto is set.
                    AppendWarning(VB6WarningID.TryCatchNotUsed)
                End If
            End If
        End If

        'se il simbolo corrente è nel codice della UserControl, allora pone un enforcement per bloccare gli eventi che
        'possono generarsi durante la costruzione del controllo e che hanno l'handler nella maschera (tipicamente GotFocus)
        If ProjectItem.RendersAsUserControl AndAlso Regex.IsMatch(outputText, " Handles MyBase\.(GotFocus|LostFocus)\s*$", RegexOptions.IgnoreCase) Then
            headerCode &= FormatCode("§tIf MyBase.HasFocusableChildControls() Then Exit Sub§n")
        End If

        'a questo punto può aggiungere tutto il codice generato all'inizio, prima crea lo stack se es. una gosub
        If procInfo.HasGosubs Then headerCode &= FormatCode("§tDim §0 As New System.Collections.Generic.Stack(Of Integer)§n", returnStackName)

        'genera l'inizializzazione del valore di ritorno della function
        If currSymbol.IsFunction Then
            headerCode &= GenerateReturnValueInitialization(currSymbol)
        End If

        Dim declareLocals As Boolean = currSymbol.GetBooleanPragma("declareimplicitvariables", False)

        For Each subSymb As VBSymbol In currSymbol.GetLocalSymbols(True)
            'scrive il warning
            headerCode &= VBWarning.GetRemarkText(currSymbol, VB6WarningID.DeclareImplicitVariable, 1, subSymb.Name)

            If subSymb.IsArray Then
                'si assicura che subSymb possieda un typeName
                Me.ConvertSymbolType(subSymb, False, False, False)
                'aggiunge il codice di dichiarazione della variabile direttamente
                headerCode &= ConvertSymbol(subSymb, "§tDim ") & vbCrLf
                procInfo.AddGeneratedVariable(subSymb)
            ElseIf declareLocals Then
                'aggiunge l'assegnamento al tipo default
                Dim code As String = ConvertSymbol(subSymb, "§tDim ")
                Dim defaultValue As String = subSymb.GetDefaultValue(code, True)
                'aggiunge il valore di default se presente
                If defaultValue.Length > 0 Then
                    ' An empty default value leaves the declaration without an initializer.
                    code &= " = " & defaultValue
                End If
                headerCode &= code & vbCrLf
                procInfo.AddGeneratedVariable(subSymb)
            End If
        Next

        If currSymbol.IsFunction OrElse currSymbol.Kind = SymbolKind.PropertyGet Then
            headerCode &= InitializeReturnValue(currSymbol)
        End If

        If MethodUsesTryCatch Then
            'se contiene le variabili locali disposable e si può usare try catch allora aggiunge il codice clean up in finally
            If currSymbol.RequiresVariablesCleanUp Then
                ' Under try/catch no extra Try is opened here; the cleanup goes in the Finally of
                ' the same Try.
                MethodMustCleanup = True
            End If
        Else
            'verifica se contiene le variabili locali disposable e se può apportare il codice di clean
            If currSymbol.RequiresVariablesCleanUp AndAlso currSymbol.Kind <> SymbolKind.Type Then

                'se il simbolo corrente è uno dei metodi set ed il simbolo relazionato al suo intero non può cleanuppare, allora non può neanche lui
                If procInfo.CanUseTryFinally AndAlso (relatedSymb Is Nothing OrElse ProjectItem.GetProcInfo(relatedSymb).CanUseTryFinally()) Then
                    'se lo può fare, forza il cleanup per il resto del metodo
                    MethodMustCleanup = True
                    'aggiunge la dichiarazione delle variabili disposable
                    For Each item As VBSymbol In currSymbol.GetDisposableChildren(False)
                        ' Disposable locals are declared before Try so they stay in scope in the
                        ' Finally that ProcessCodeBlockEnd writes; a variable declared inside the
                        ' Try block would not be visible there.
                        headerCode &= ConvertSymbol(item, "§tDim ") & vbCrLf
                        procInfo.AddGeneratedVariable(item)
                    Next
                    headerCode &= "§tTry§n"
                Else
                    ' Without try/finally, the method gets a remark instead of cleanup code, and
                    ' MethodMustCleanup stays false.
                    headerCode &= VBWarning.GetRemarkText(currSymbol, VB6WarningID.NoCleanupCodeCanBeGenerated, CodeIndentLevel)
                End If
            End If
        End If

        If getsConverted Then
            headerCode &= GeneratePendingLocalSymbols(currSymbol)
        End If

        'commenta il codice generato
        If OutputMode = MigrationMode.Remarks OrElse CurrentBlockRemoveMode = MigrationMode.Remarks OrElse currSymbol.GetOption("RemarkMethodBody") Then
            ' In remarks mode the whole header is prefixed with EXCLUDED, so its declarations do
            ' not take effect.
            headerCode = PrefixIgnored(headerCode, True, True)
        End If

        'stampa il codice alla fine di tutto
        outputText = outputText & headerCode

    End Sub

    ''' <summary>
    ''' Runs only with the InitReturnValue option. Boolean, the listed numeric types and Date get a
    ''' value; every other type gets nothing.
    ''' </summary>
    Private Function InitializeReturnValue(ByVal symbol As VBSymbol) As String

        If Not symbol.GetOption("InitReturnValue") Then Return ""
        'a questo punto può assegnare il valore alla funzione
        If IsAnyOf(symbol.TypeName, "Boolean") Then
            Return FormatCode("§t§0 = False§n", symbol.Name)
        ElseIf IsAnyOf(symbol.TypeName, "Byte", "Integer", "Long", "Double", "Decimal") Then
            Return FormatCode("§t§0 = 0§n", symbol.Name)
        ElseIf IsAnyOf(symbol.TypeName, "Date") Then
            Return FormatCode("§t§0 = EmptyDate6§n", symbol.Name)
        End If
        'generare solo Nothing anche per le strutture crea problemi soprattutto se si tratta dei campi di un tipo
        '(array vannoo inizializzati e non settati a nothing)

        Return ""

    End Function

    Private Sub ProcessCodeBlockEnd(ByVal currSymbol As VBSymbol, Optional ByRef separateMethods As String = "")

        'genera un return handler se non generato
        If MethodExitCode.Length > 0 AndAlso Not MethodMustCleanup Then EmitCode("§0§n", MethodExitCode)
        ' Separate methods must be finished before the builder is read below.
        ProcessEndOfSeparateMethod(currSymbol)
        'legge il separate method corrente e resetta il suo codebuilder
        separateMethods = SeparateMethodCodeBuilder.ToString
        ' Clearing the builder keeps this method's separate methods out of the next one.
        SeparateMethodCodeBuilder.Length = 0
        If CurrentBlockRemoveMode = MigrationMode.Remarks Then
            separateMethods = PrefixIgnored(separateMethods, True, True)
        End If

        'emette il codice relativo al metodo corrente
        'if necessary, generates the Select Case statement that evaluates the return stack
        If ReturnLabelCount > 0 Then
            ' EmitCode writes into CodeBuilder, so it is swapped for a scratch builder to collect
            ' the return handler and then restored.
            Dim prevCodebuilder As System.Text.StringBuilder = CodeBuilder
            CodeBuilder = New System.Text.StringBuilder

            ' The handler pops the return stack and jumps to the matching return label. An empty
            ' stack raises error 3.
            EmitCode("§0§1:§nIf §2.Count = 0 Then Err.Raise(3)§nSelect Case §2.Pop()§n", LabelPrefix, returnHandlerName, returnStackName)
            Dim labelName As String
            For index As Integer = 1 To ReturnLabelCount
                labelName = LabelPrefix & returnLabelName & index.ToString
                'genera una riga case solo se è stata generata la label associata
                If GeneratedLabels.ContainsKey(labelName) AndAlso GeneratedLabels(labelName) = MigrationMode.On Then
                    EmitCode("§tCase §0: GoTo §1§n", index, labelName)
                End If
            Next
            EmitCode("End Select§n")
            'aggiunge il return handler al codice di epilogo
            MethodEpilogueCode &= CodeBuilder.ToString
            'ripristina il codeBuilder originale
            CodeBuilder = prevCodebuilder
        End If

        If MethodEpilogueCode.Length > 0 Then
            'aggiunge il codice generato ad una linea vuota alla fine del metodo corrente
            Dim sbName As String = currSymbol.Kind.ToString
            If sbName.StartsWith("Property") Then sbName = "Property"
            ' The Exit statement stops normal flow from falling into the epilogue. All three
            ' property kinds map to Exit Property.
            EmitCode("Exit §0§n§n§1§n", sbName, MethodEpilogueCode)
        End If

        If MethodUsesTryCatch Then
            Dim procInfo As VBProcedure = ProjectItem.GetProcInfo(currSymbol)
            ' A Catch is written only for On Error Resume Next, and its body does nothing.
            If procInfo IsNot Nothing AndAlso procInfo.HasOnErrorResumeNext Then
                EmitCode("Catch§n§t' Do nothing if an error occurs§n")
                ' Without cleanup the exit code is repeated in the Catch; with cleanup it goes in
                ' the Finally.
                If MethodExitCode.Length > 0 AndAlso Not MethodMustCleanup Then EmitCode("§t§0§n", MethodExitCode)
            End If
        End If

        If MethodMustCleanup Then
            'genera il codice di setnothing solo se ci sono delle variabili disposable nel subsymbol corrente
            EmitCode("Finally§n§t' Clean up all disposable variables§n")
            EmitCode(GenerateSetNothingCode(currSymbol, 1))
            ' With cleanup, MethodExitCode is emitted only here, since it was skipped at the top
            ' of this method.
            If MethodExitCode.Length > 0 Then EmitCode("§t§0§n", MethodExitCode)
            EmitCode("End Try§n")
        ElseIf MethodUsesTryCatch Then
            EmitCode("End Try§n")
        End If

        'resetta il contenuto dello stack corrente
        ProjectItem.PopSymbol()
        'resetta il codice di epilogo
        MethodEpilogueCode = ""

    End Sub

End Class
