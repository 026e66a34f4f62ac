' Computes code metrics as dictionaries from CodeMetric to Double at four nested levels (solution,
' project, project item and procedure) and stores each result in the matching symbol's
' CodeMetrics. CreateSolutionMetrics starts the chain. Each constructor zeroes the metric ranges
' for its level, counts what it sees itself, builds its children's metrics, adds their values into
' its own and then recomputes the ratio metrics from the summed totals. The procedure constructor
' walks statements until an End statement and derives a cyclomatic index and nesting depth from a
' stack of block counters. FindSymbols later collects symbols at a chosen level and sorts them by
' one metric.
Option Strict Off
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.FrameworkIntegration
Imports DorteTia.VBLibrary.CodeSnippets
Imports DorteTia.VBMigrationEngine.StandardAddIn

Public Class VBCodeMetrics
    Inherits Dictionary(Of CodeMetric, Double)

    ''' <summary>
    ''' Orders symbols by one metric's value in their CodeMetrics. Descending negates only the
    ''' metric comparison, so ties always fall back to FullName in ascending order. Both symbols
    ''' must already have metrics holding SortKey, or the dictionary read throws.
    ''' </summary>
    Private Class CodeMetricComparer
        Implements IComparer(Of VBSymbol)

        Public SortKey As CodeMetric
        Public Descending As Boolean

        Public Sub New(metric As CodeMetric, sortDescending As Boolean)
            Me.SortKey = metric
            Me.Descending = sortDescending
        End Sub

        Public Function Compare(x As VBSymbol, y As VBSymbol) As Integer Implements IComparer(Of VBSymbol).Compare
            Dim result As Integer = x.CodeMetrics(SortKey).CompareTo(y.CodeMetrics(SortKey))
            If Descending Then result = -result
            If result = 0 Then result = x.FullName.CompareTo(y.FullName)
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Solution level, reached only through CreateSolutionMetrics: the project constructor fills
    ''' each project symbol's metrics, which are then summed into this instance.
    ''' </summary>
    Private Sub New(sol As VBSolution)
        InitMetricsForProject()
        For Each prj As VBProject In sol.Projects
            prj.Symbol.CodeMetrics = New VBCodeMetrics(prj)
            AddToCodeMetrics(prj.Symbol.CodeMetrics)
        Next
        ' Runs after summing, so ratios come from the solution totals rather than from the sum of
        ' each project's own ratios.
        EvalDerivedMetrics()
    End Sub

    Public Sub New(prj As VBProject)
        InitMetricsForProject()
        ' A kind missing from the Select below counts only toward this total, not toward any
        ' per-kind count.
        Me(CodeMetric.ProjectItems) = prj.ProjectItems.Count
        For Each prjItem As VBProjectItem In prj.ProjectItems
            ' Count project items
            Select Case prjItem.Kind
                ' Form and MDIForm both count toward Forms.
                Case ProjectItemKind.Form, ProjectItemKind.MDIForm
                    Me(CodeMetric.Forms) += 1
                Case ProjectItemKind.Module
                    Me(CodeMetric.Modules) += 1
                Case ProjectItemKind.UserControl
                    Me(CodeMetric.UserControls) += 1
                Case ProjectItemKind.Class
                    Me(CodeMetric.Classes) += 1
                Case ProjectItemKind.DataEnvironment
                    Me(CodeMetric.DataEnvironments) += 1
                Case ProjectItemKind.PropertyPage
                    Me(CodeMetric.PropertyPages) += 1
                Case ProjectItemKind.UserDocument
                    Me(CodeMetric.UserDocuments) += 1
            End Select
            If Not prjItem.OptionExplicit Then Me(CodeMetric.ProjectItemsWithOptionExplicitOff) += 1
            ' Check potential COM classes
            If prjItem.Kind = ProjectItemKind.Class AndAlso _
                prjItem.Symbol.Scope = SymbolScope.Public Then
                Me(CodeMetric.ComClasses) += 1
            End If
            ' Check interfaces
            If prjItem.GeneratesInterface() Then Me(CodeMetric.Interfaces) += 1
            ' Check Disposable class
            If prjItem.Symbol.TestModifiers(SymbolModifiers.Disposable) Then Me(CodeMetric.DisposableClasses) += 1
            ' Check Collection class
            If prjItem.IsSerializable Then Me(CodeMetric.CollectionClasses) += 1
            ' Check MTS classes
            If prjItem.IsMtsClass Then Me(CodeMetric.MtsClasses) += 1
            ' This dictionary was initialised with every range, so all item-level keys find a slot
            ' when the item's values are added.
            prjItem.Symbol.CodeMetrics = New VBCodeMetrics(prjItem)
            AddToCodeMetrics(prjItem.Symbol.CodeMetrics)
        Next
        EvalDerivedMetrics()
    End Sub

    ''' <summary>
    ''' Project item level. Symbol counts come first, then each procedure's metrics are built and
    ''' summed in. After that the code-block range is reset and recounted over the whole file, so
    ''' file lines, characters and statements replace the procedure totals, while procedure-only
    ''' metrics such as Parameters keep their summed values.
    ''' </summary>
    Public Sub New(prjItem As VBProjectItem)
        InitMetricsForProjectItem()
        ' Evaluate key symbol metrics
        For Each sym As VBSymbol In prjItem.Symbol.Symbols
            ' Symbols without a declaring statement are skipped.
            If sym.Statement Is Nothing Then Continue For
            ' The ElseIf chain puts each symbol in one category only, with Declare tested before
            ' fields, methods, properties and events.
            If sym.IsDeclare() Then
                Me(CodeMetric.Declares) += 1
            ElseIf sym.Kind = SymbolKind.ClassVar Then
                Me(CodeMetric.Fields) += 1
                If sym.IsPublic() Then
                    Me(CodeMetric.PublicFields) += 1
                    ' A public field in a Module counts both as a public field and as a global
                    ' variable.
                    If prjItem.Kind = ProjectItemKind.Module Then Me(CodeMetric.GlobalVariables) += 1
                End If
                EvalVariableMetric(sym)
            ElseIf sym.IsMethod(True) Then
                Me(CodeMetric.Methods) += 1
                ' Any scope other than Private counts as public here, for methods and properties
                ' alike.
                If sym.Scope <> SymbolScope.Private Then Me(CodeMetric.PublicMethods) += 1
            ElseIf sym.Kind = SymbolKind.Property Then
                Me(CodeMetric.Properties) += 1
                If sym.Scope <> SymbolScope.Private Then Me(CodeMetric.PublicProperties) += 1
            ElseIf sym.Kind = SymbolKind.Event Then
                Me(CodeMetric.Events) += 1
            End If
        Next
        Dim cnt As Integer = prjItem.Statements.Count
        Dim statIx As Integer = 0
        ' startStat marks the last statement that is neither a remark nor empty. A procedure's
        ' range begins just after it, so remarks and blank lines directly above a header are
        ' measured as part of that procedure.
        Dim startStat As Integer = 0
        While statIx < cnt
            Dim stat As VBStatement = prjItem.Statements(statIx)
            ' The loop still visits every statement of a body. Code inside a procedure keeps
            ' moving startStat, so after End Sub it points at that End statement, ready for the
            ' next header.
            If stat.Keyword.IsAnyOf("sub", "function", "property get", "property let", "property set") Then
                ' Start of procedure
                Dim methodSymbol As VBSymbol = stat.Symbols(0)
                ' startStat + 1 is an expression, so the ByRef index the constructor advances is a
                ' temporary copy and this loop's position does not move.
                methodSymbol.CodeMetrics = New VBCodeMetrics(methodSymbol, prjItem.Statements, startStat + 1)
                AddToCodeMetrics(methodSymbol.CodeMetrics)
            ElseIf Not stat.IsRemarkOrEmpty(False) Then
                ' Advance start of declaration code
                startStat = statIx
            End If
            statIx += 1
        End While
        ' Evaluate code metrics
        InitMetricsForCodeBlock()
        ' The reset just above discarded the procedure sums for this range; from here those counts
        ' cover the whole file, declarations included. FileSize measures FileText and TotalChars
        ' measures SourceCode, both in characters.
        Me(CodeMetric.FileSize) = prjItem.FileText.Length
        Me(CodeMetric.TotalChars) = prjItem.SourceCode.Length
        ' Evaluate line metrics
        Dim lineSplitter As New LineSplitter(prjItem.SourceCode)
        ' Lines are classified by trimmed text as empty, remark (starting with an apostrophe or
        ' "Rem ") or code. A code line with a trailing remark counts as code.
        Me(CodeMetric.TotalLines) = lineSplitter.Length
        For i As Integer = 0 To lineSplitter.Length - 1
            Dim trimmedLine As String = lineSplitter(i).Trim()
            If trimmedLine.Length = 0 Then
                Me(CodeMetric.EmptyLines) += 1
            ElseIf trimmedLine.StartsWithAnyOf("'", "Rem ") Then
                Me(CodeMetric.RemarkLines) += 1
            Else
                Me(CodeMetric.CodeLines) += 1
            End If
        Next
        ' Evaluate remaining statement metrics
        For Each stat As VBStatement In prjItem.Statements
            ' Statements are counted apart from lines, so a line with several statements adds
            ' several CodeStatements, and a trailing remark also adds to Remarks.
            Select Case stat.Keyword
                Case ""
                    ' Empty lines are counted from the line split above
                Case "pragma§"
                    Me(CodeMetric.Pragmas) += 1
                Case "rem"
                    Me(CodeMetric.Remarks) += 1
                    Me(CodeMetric.RemarkChars) += stat.CodeText.Trim().Length
                Case Else
                    Me(CodeMetric.CodeStatements) += 1
                    Me(CodeMetric.CodeChars) += stat.CodeText.Trim().Length
            End Select
        Next
        ' A second pass counts Enum and Type blocks by their opening keyword and each item
        ' statement inside them. Only the opening #If of a conditional block is counted.
        For Each stat As VBStatement In prjItem.Statements
            Select Case stat.Keyword
                Case "enum"
                    Me(CodeMetric.Enums) += 1
                Case "enumitem§"
                    Me(CodeMetric.EnumItems) += 1
                Case "type"
                    Me(CodeMetric.Udts) += 1
                Case "typeitem§"
                    Me(CodeMetric.UdtItems) += 1
                Case "#if"
                    Me(CodeMetric.IfDirectives) += 1
            End Select
        Next
        If prjItem.HasDesigner Then
            ' Controls counts every child component of the designer; UnsupportedControls counts
            ' those whose NetType is VB6Placeholder.
            Dim childComponents As List(Of VBComponent) = prjItem.Component.GetChildComponents(False)
            Me(CodeMetric.Controls) = childComponents.Count
            Me(CodeMetric.ControlArrays) = prjItem.ControlArrays.Count
            For Each compo As VBComponent In childComponents
                If compo.NetType Is GetType(VB6Placeholder) Then Me(CodeMetric.UnsupportedControls) += 1
            Next
        End If
        EvalDerivedMetrics()
    End Sub

    ''' <summary>
    ''' Procedure level. Scans one statement per pass from statIndex until End Sub, End Function or
    ''' End Property, or until the list runs out, so remarks placed before the header are included.
    ''' </summary>
    Private Sub New(methodSymbol As VBSymbol, statements As List(Of VBStatement), ByRef statIndex As Integer)
        InitMetricsForMethod()
        EvalMethodMetrics(methodSymbol)
        ' Evaluate cyclomatic complexicy index
        Dim nestingLevel As Integer = 0
        Dim nestingStack As New Stack(Of Integer)()
        ' One counter per open block sits above a base entry of 1. Every pop is guarded by Count,
        ' so the stack never drops below that entry and the final Pop always succeeds.
        nestingStack.Push(1)
        While True
            If statIndex >= statements.Count Then
                If VB6SpecialMethods.ConditionalBreak(2) Then Debugger.Break()
                Exit While
            End If
            Dim stat As VBStatement = statements(statIndex)
            ' A statement starts a physical line only if the previous statement ended with a line
            ' break, so statements joined by colons add to CodeLines once. The first statement in
            ' the list is never treated as first on its line.
            Dim firstOnLine As Boolean = (statIndex > 0 AndAlso statements(statIndex - 1).Delimiter = vbCrLf)
            ' Evaluate general code lines
            Me(CodeMetric.TotalLines) += 1
            Me(CodeMetric.TotalChars) += stat.Text.Length
            Select Case stat.Keyword
                Case ""
                    Me(CodeMetric.EmptyLines) += 1
                Case "rem"
                    Me(CodeMetric.Remarks) += 1
                    Me(CodeMetric.RemarkChars) += stat.CodeText.Trim().Length
                    If firstOnLine Then Me(CodeMetric.RemarkLines) += 1
                Case "pragma§"
                    Me(CodeMetric.Pragmas) += 1
                Case Else
                    Me(CodeMetric.CodeStatements) += 1
                    Me(CodeMetric.CodeChars) += stat.CodeText.Trim().Length
                    If firstOnLine Then Me(CodeMetric.CodeLines) += 1
            End Select
            ' Eval cyclomatic complexity
            Select Case stat.Keyword
                Case "if", "for", "for each", "do while", "do until", "while"
                    ' Example: [1] becomes [1,2] at If, [1,3] at ElseIf and [4] at End If, so a
                    ' procedure with one If/ElseIf block reports CyclomaticIndex 4.
                    nestingStack.Push(2)
                ' Example: Select Case with two Cases goes [1] → [1,1] → [1,2] → [1,3], and End
                ' Select folds it to [4].
                Case "do", "select case"
                    ' Sync with RSF method CyclomaticIndex
                    nestingStack.Push(1)
                Case "elseif", "case"
                    ' Sync with RSF method CyclomaticIndex
                    If nestingStack.Count >= 1 Then nestingStack.Push(nestingStack.Pop() + 1)
                Case "end if", "end select", "next", "loop", "wend"
                    ' Sync with RSF method CyclomaticIndex
                    If nestingStack.Count >= 2 Then
                        ' Closing a block folds its counter into the enclosing one. With fewer
                        ' than two entries the end keyword changes nothing.
                        nestingStack.Push(nestingStack.Pop() + nestingStack.Pop())
                    End If
                Case "loop while", "loop until"
                    ' Sync with RSF method CyclomaticIndex
                    If nestingStack.Count >= 2 Then nestingStack.Push(nestingStack.Pop() + 1 + nestingStack.Pop())
                Case "exit sub", "exit function", "exit property"
                    ' This would implicitly create a secondary exit point
                    Me(CodeMetric.ExitPoints) += 1
                ' ExitPoints counts each Exit plus the final End, so a procedure with two Exit Sub
                ' statements reports 3, and one with none reports 1.
                Case "end sub", "end function", "end property"
                    ' This terminates the exit point chain
                    Me(CodeMetric.ExitPoints) += 1
                    Exit While
                Case "goto"
                    Me(CodeMetric.Gotos) += 1
                Case "gosub"
                    Me(CodeMetric.Gosubs) += 1
                Case "on goto", "on gosub"
                    Me(CodeMetric.OnGotosAndGosubs) += 1
                Case "on error"
                    Me(CodeMetric.OnErrors) += 1
                Case "resume"
                    Me(CodeMetric.Resumes) += 1
                Case "open", "close", "get", "put", "lock", "unlock", "input", "line input"
                    Me(CodeMetric.FileOperations) += 1
            End Select
            ' NestingLevel is the deepest stack size seen, base entry included, so a procedure
            ' without blocks reports 1 and an If inside a For reports 3.
            If nestingLevel < nestingStack.Count Then nestingLevel = nestingStack.Count
            statIndex += 1
        End While
        Me(CodeMetric.CyclomaticIndex) = nestingStack.Pop()
        Me(CodeMetric.NestingLevel) = nestingLevel
        EvalDerivedMetrics()
    End Sub

    ''' <summary>
    ''' Creates or zeroes each key by counting through the enum's numeric values, so each range
    ''' relies on its members being declared consecutively. The Init methods nest, each calling the
    ''' smaller one first, so higher levels hold every lower level's keys.
    ''' </summary>
    Private Sub InitMetricRange(fromMetric As CodeMetric, toMetric As CodeMetric)
        For i As CodeMetric = fromMetric To toMetric
            Me(i) = 0
        Next
    End Sub

    Private Sub InitMetricsForCodeBlock()
        InitMetricRange(CodeMetric.TotalChars, CodeMetric.AverageCodeLineLength)
    End Sub

    Private Sub InitMetricsForMethod()
        InitMetricsForCodeBlock()
        InitMetricRange(CodeMetric.Parameters, CodeMetric.NestingLevel)
    End Sub

    Private Sub InitMetricsForProjectItem()
        InitMetricsForMethod()
        InitMetricRange(CodeMetric.FileSize, CodeMetric.UnsupportedControls)
    End Sub

    Private Sub InitMetricsForProject()
        InitMetricsForProjectItem()
        InitMetricRange(CodeMetric.ProjectItems, CodeMetric.ProjectItemsWithOptionExplicitOff)
    End Sub

    ''' <summary>
    ''' Adds a child's values only for keys this instance already holds, so this level's Init call
    ''' decides what rolls up. The keys are copied first so values can be written during the loop
    ''' without enumerating the live key collection.
    ''' </summary>
    Private Sub AddToCodeMetrics(sourceMetrics As VBCodeMetrics)
        Dim allKeys As New List(Of CodeMetric)(Keys)
        For Each metric As CodeMetric In allKeys
            If sourceMetrics.ContainsKey(metric) Then Me(metric) += sourceMetrics(metric)
        Next
    End Sub

    Private Sub EvalMethodMetrics(methodSymbol As VBSymbol)
        If methodSymbol Is Nothing Then Return
        Me(CodeMetric.Parameters) += methodSymbol.ParametersCount
        ' Every symbol under the procedure that is not a parameter counts as a local variable, and
        ' all of them, parameters included, go through EvalVariableMetric.
        Me(CodeMetric.LocalVariables) += methodSymbol.Symbols.Count - methodSymbol.ParametersCount
        For Each varSym As VBSymbol In methodSymbol.Symbols
            EvalVariableMetric(varSym)
        Next
    End Sub

    Private Sub EvalVariableMetric(varSymbol As VBSymbol)
        ' Each variable lands only in the first matching category; for example, a Variant array
        ' with nonzero lower bounds counts as a Variant only.
        If varSymbol.IsFixedString() Then
            Me(CodeMetric.FixedLengthVariables) += 1
        ElseIf varSymbol.IsVariant() Then
            Me(CodeMetric.VariantVariables) += 1
        ElseIf varSymbol.IsAutoInstancing() Then
            Me(CodeMetric.AutoInstancingVariables) += 1
        ElseIf varSymbol.IsArray() AndAlso varSymbol.HasNonzeroLBounds() Then
            Me(CodeMetric.NonZeroBoundArrayVariables) += 1
        ElseIf varSymbol.TestModifiers(SymbolModifiers.ImplicitlyDeclared) Then
            Me(CodeMetric.ImplicitLocalVariables) += 1
        End If
    End Sub

    Private Sub EvalDerivedMetrics()
        ' Both divisors must be positive, which avoids division by zero and otherwise leaves the
        ' ratios unchanged. Example: 10 remark lines over 40 code lines give 0.25, and 1200 code
        ' characters over 40 lines give an average length of 30.
        If Me(CodeMetric.CodeLines) > 0 AndAlso _
           Me(CodeMetric.CodeChars) > 0 Then
            Me(CodeMetric.RemarkToCodeLinesRatio) = Me(CodeMetric.RemarkLines) / Me(CodeMetric.CodeLines)
            Me(CodeMetric.RemarkToCodeCharsRatio) = Me(CodeMetric.RemarkChars) / Me(CodeMetric.CodeChars)
            Me(CodeMetric.AverageCodeLineLength) = Me(CodeMetric.CodeChars) / Me(CodeMetric.CodeLines)
        End If
    End Sub

    ''' <summary>
    ''' Building the solution metrics builds every project, item and procedure metric on the way,
    ''' which FindSymbols and its comparer depend on.
    ''' </summary>
    Public Shared Sub CreateSolutionMetrics(solution As VBSolution)
        solution.Symbol.CodeMetrics = New VBCodeMetrics(solution)
    End Sub

    ''' <summary>
    ''' Recurses down from the given symbol to the requested level. Nested calls pass
    ''' CodeMetric.None, so only the outermost call sorts, once over the combined list. Symbol kinds
    ''' not listed contribute nothing.
    ''' </summary>
    Public Shared Function FindSymbols(parentSymbol As VBSymbol, resultLevel As SymbolLevel, sortKey As CodeMetric, Optional descending As Boolean = False) As List(Of VBSymbol)
        Dim resSyms As New List(Of VBSymbol)()
        Select Case parentSymbol.Kind
            Case SymbolKind.Solution
                ' Find top-level symbols also in project items
                For Each prj As VBProject In CType(parentSymbol.Value, VBSolution).Projects
                    resSyms.AddRange(VBCodeMetrics.FindSymbols(prj.Symbol, resultLevel, CodeMetric.None, False))
                Next
            Case SymbolKind.Project
                If resultLevel = SymbolLevel.Project Then
                    ' Return projects only
                    resSyms.Add(parentSymbol)
                Else
                    ' Find top-level symbols also in project items
                    For Each prjItem As VBProjectItem In CType(parentSymbol.Value, VBProject).ProjectItems
                        resSyms.AddRange(VBCodeMetrics.FindSymbols(prjItem.Symbol, resultLevel, CodeMetric.None, False))
                    Next
                End If
            Case SymbolKind.Module, SymbolKind.Class, SymbolKind.Form, SymbolKind.UserControl
                If resultLevel = SymbolLevel.ProjectItem Then
                    ' Return project items only
                    resSyms.Add(parentSymbol)
                ElseIf resultLevel = SymbolLevel.ClassMember Then
                    ' Exclude local variables
                    For Each sym As VBSymbol In parentSymbol.Symbols
                        ' Only members that received metrics are returned; in this class that
                        ' happens only for procedure headers.
                        If sym.CodeMetrics IsNot Nothing Then resSyms.Add(sym)
                    Next
                End If
        End Select
        ' The sort key must exist in every returned symbol's metrics, since the comparer reads it
        ' directly.
        If sortKey <> CodeMetric.None Then resSyms.Sort(New CodeMetricComparer(sortKey, descending))
        Return resSyms
    End Function

End Class
