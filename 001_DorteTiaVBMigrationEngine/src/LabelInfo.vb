' Records what is known about one label in a VB procedure and derives the parameter list needed to
' turn the code reached from that label into a separate method. CreateParameterList scans the
' statements from the label up to an end index. It clones the enclosing symbol's parameters and
' locals that this code uses or that its Gosub targets need, and pushes each clone to the labels
' that Gosub here through ReferencingLabels. GetParametersText and the GetArgumentsText methods
' then render Symbols as a declaration list or as a call argument list.
' UpdateCanBeConvertedToMethod spreads a "cannot convert" verdict across that label graph, with a
' guard flag that stops cycles.
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.Internal

Public Class LabelInfo

    Public Name As String
    Public Procedure As VBProcedure
    Public StatIndex As Integer
    Public CodeBlockLevel As Integer
    Public IsInsideErrorHandler As Boolean
    Public IsReferenced As Boolean
    Public IsGosubTarget As Boolean
    Public IsReferencedFromMethodBody As Boolean
    ''' <summary>
    ''' Starts True; UpdateCanBeConvertedToMethod is the only code here that changes it, and it only
    ''' ever sets it to False.
    ''' </summary>
    Public CanBeConvertedToMethod As Boolean = True
    Public MethodName As String = ""

    ''' <summary>
    ''' Labels whose scanned range contains a Gosub to this label, filled by CreateParameter running
    ''' on those callers. A symbol added here is cloned into each of them, so a caller can pass
    ''' along whatever this label's method needs.
    ''' </summary>
    Public ReferencingLabels As New List(Of LabelInfo)

    ''' <summary>
    ''' Stays Nothing until CreateParameterList runs; while it is Nothing, every text method returns
    ''' an empty string.
    ''' </summary>
    Public Symbols As VBSymbolCollection
    ''' <summary>
    ''' Set while UpdateCanBeConvertedToMethod runs, so a recursive call that comes back to this
    ''' label returns False at once instead of looping.
    ''' </summary>
    Private updatingCanBeConvertedToMethod As Boolean

    ''' <summary>
    ''' Joins each symbol's NetName in collection order and puts "ref " before those that
    ''' IsByrefParameter reports; by-reference a followed by b gives "ref a, b".
    ''' </summary>
    Public Function GetArgumentsTextCS(codegen As CodeGenerator) As String

        If Symbols Is Nothing Then Return ""

        Dim rtn As String = ""
        Dim sep As String = ""


        For Each symbol As VBSymbol In Symbols
            rtn += sep + IIF(symbol.IsByrefParameter(), "ref ", "") + symbol.NetName
            sep = ", "
        Next

        Return rtn

    End Function

    Public Sub New(name As String, procedure As VBProcedure)
        Me.Name = name
        Me.Procedure = procedure
    End Sub

    Public Sub CreateParameterList(statements As List(Of VBStatement), endStatIndex As Integer,
                                  parentSymbol As VBSymbol)

        Dim pragmaConvertGosubs = parentSymbol.Pragmas.Search("convertgosubs")

        Dim optimize As Boolean = pragmaConvertGosubs IsNot Nothing AndAlso CBool(pragmaConvertGosubs.Arguments(1))

        ' A fresh collection on every call, so symbols from an earlier call are dropped.
        Symbols = New VBSymbolCollection

        For Each paramSymbol As VBSymbol In parentSymbol.Symbols
            If paramSymbol.IsKindOf(SymbolKind.Parameter, SymbolKind.LocalVar) Then
                CreateParameter(paramSymbol, statements, endStatIndex, optimize)
            End If
        Next

        ' Runs once all symbols are known. copyByVal True lets a caller's clone keep the ByVal
        ' mark a parameter earned here.
        For Each labelInfo As LabelInfo In ReferencingLabels
            For Each paramSymbol As VBSymbol In Symbols
                labelInfo.CloneAddSymbol(paramSymbol, True)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Decides whether paramSymbol is needed by the statements from StatIndex through endStatIndex,
    ''' and whether it can stay ByVal there.
    ''' </summary>
    Private Sub CreateParameter(paramSymbol As VBSymbol, statements As List(Of VBStatement),
                                endStatIndex As Integer,
                                optimize As Boolean)

        Dim symbolFound As VBSymbol = Nothing

        For index = StatIndex To endStatIndex
            Dim statement As VBStatement = statements(index)

            ' Registers this label as a caller of the Gosub target; if the target already needs
            ' the symbol, this label needs it too so it can forward it.
            If statement.Keyword = "gosub" Then
                Dim label As String = statement.ArgumentText
                Dim labelInfo As LabelInfo = Procedure.GetLabelInfo(label)
                If Not labelInfo.ReferencingLabels.Contains(Me) Then
                    labelInfo.ReferencingLabels.Add(Me)
                End If

                ' A StatIndex of 0 is treated as the target's label never having been defined.
                If labelInfo.StatIndex = 0 Then
                    Continue For   ' Gosub to undefined label
                End If

                If labelInfo.Symbols Is Nothing Then
                    Continue For
                End If
                Dim symbol As VBSymbol = labelInfo.Symbols(paramSymbol.Name)
                If symbol Is Nothing Then
                    Continue For
                End If

                If symbolFound Is Nothing Then
                    symbolFound = CloneAddSymbol(paramSymbol)
                End If
                ' The target takes the symbol by reference, so ByVal is ruled out here as well.
                If Not symbol.TestModifiers(SymbolModifiers.ByVal) Then
                    optimize = False
                End If
            End If

            If Not statement.HasArguments Then Continue For

            For Each argument As VBArgument In statement.Arguments
                ' A negative result means the argument doesn't mention the symbol.
                If argument.FindSymbol(paramSymbol, True) < 0 Then Continue For
                symbolFound = CloneAddSymbol(paramSymbol)
                ' With optimize on, every statement from this first use to the end is checked, and
                ' a single assignment rules out ByVal.
                If Not optimize Then Exit For

                For index2 = index To endStatIndex
                    Dim statement2 As VBStatement = statements(index2)
                    If paramSymbol.IsAssigned(statement2, Nothing) Then
                        optimize = False
                        Exit For
                    End If
                Next
                Exit For

            Next
            ' Once the symbol is needed and ByVal is ruled out, later statements can change
            ' nothing.
            If symbolFound IsNot Nothing And Not optimize Then Exit For
        Next

        ' ByVal is set only on a symbol that was needed and was never assigned in range or passed
        ' to a by-reference Gosub target.
        If symbolFound Is Nothing Then
        ElseIf optimize Then
            symbolFound.SetModifiers(SymbolModifiers.ByVal)
        End If

    End Sub

    ''' <summary>
    ''' Returns the existing symbol when the name is already present, so repeated calls add one
    ''' symbol per name. Otherwise it clones the symbol as a plain Parameter with Optional,
    ''' ParamArray, ByVal and ByRef cleared.
    ''' </summary>
    Private Function CloneAddSymbol(paramSymbol As VBSymbol, Optional copyByVal As Boolean = False) As VBSymbol

        Dim newSymbol As VBSymbol

        Dim symbol As VBSymbol = Symbols(paramSymbol.Name)
        If symbol IsNot Nothing Then Return symbol

        newSymbol = paramSymbol.Clone()

        newSymbol.Kind = SymbolKind.Parameter
        newSymbol.ClearModifiers(SymbolModifiers.Optional Or SymbolModifiers.ParamArray _
                                 Or SymbolModifiers.ByVal Or SymbolModifiers.ByRef)
        If paramSymbol.IsArray Then
            ' Only the rank is kept, at least 1, so a rank of 0 yields 1.
            newSymbol.Value = Math.Max(paramSymbol.ArrayRank, 1)     ' Don't declare dimensions here
        End If
        If copyByVal AndAlso paramSymbol.TestModifiers(SymbolModifiers.ByVal) Then
            newSymbol.SetModifiers(SymbolModifiers.ByVal)
        End If
        Symbols.Add(newSymbol)
        For Each labelInfo As LabelInfo In ReferencingLabels
            ' Callers whose Symbols is still Nothing are skipped; they copy everything later in
            ' their own CreateParameterList. The name check together with the early return ends
            ' the recursion when labels Gosub each other in a cycle.
            If labelInfo.Symbols IsNot Nothing AndAlso Not labelInfo.Symbols.ContainsKey(newSymbol.Name) Then
                labelInfo.CloneAddSymbol(newSymbol, copyByVal)
            End If
        Next
        Return newSymbol

    End Function

    Public Function GetParametersText(codegen As CodeGenerator) As String
        If Symbols Is Nothing Then Return ""
        Dim rtn = codegen.ConvertSymbolList(Symbols)
        Return rtn
    End Function


    Public Function GetArgumentsText(codegen As CodeGenerator) As String

        ' The Visual Basic form has no ref prefix.
        If TranslateHelpers.UseCSharp Then Return GetArgumentsTextCS(codegen)

        If Symbols Is Nothing Then Return ""

        Dim rtn As String = ""
        Dim sep As String = ""


        For Each symbol As VBSymbol In Symbols
            rtn += sep + symbol.NetName
            sep = ", "
        Next

        Return rtn

    End Function

    ''' <summary>
    ''' Returns whether this label can still become a method once its callers' verdicts are taken
    ''' in. One caller that cannot be converted makes this label unconvertible too, and a re-entry
    ''' during the same walk returns False.
    ''' </summary>
    Public Function UpdateCanBeConvertedToMethod() As Boolean
        If updatingCanBeConvertedToMethod Then Return False
        updatingCanBeConvertedToMethod = True

        If CanBeConvertedToMethod Then
            For Each labelInfo As LabelInfo In ReferencingLabels
                If labelInfo IsNot Me AndAlso Not labelInfo.UpdateCanBeConvertedToMethod() Then
                    CanBeConvertedToMethod = False
                    Exit For
                End If
            Next
        End If


        ' When the verdict is False, each other label that lists this one as a caller and is still
        ' convertible, and each label among this one's callers, is marked unconvertible and then
        ' re-evaluated.
        If Not CanBeConvertedToMethod Then
            For Each labelInfo1 As LabelInfo In Procedure.LabelInfos
                If labelInfo1 IsNot Me AndAlso
                    labelInfo1.CanBeConvertedToMethod AndAlso
                    labelInfo1.ReferencingLabels.Contains(Me) Then
                ElseIf Not ReferencingLabels.Contains(labelInfo1) Then
                    Continue For
                End If
                labelInfo1.CanBeConvertedToMethod = False
                labelInfo1.UpdateCanBeConvertedToMethod()
            Next
        End If

        updatingCanBeConvertedToMethod = False
        Return CanBeConvertedToMethod
    End Function

End Class
