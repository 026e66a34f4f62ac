Imports System.Text
Imports System.Runtime.InteropServices

Imports DorteTia.VB6Library
Imports System.Text.RegularExpressions

Partial Public Class CodeGenerator

   ' isolates the output from a SELECT CASE statement 
   Private Class SelectCaseInfo
      Public Expression As String
      Public UseIf As Boolean
      Public Symbol As VBSymbol
      Public CaseValues As New List(Of String)
      Public LoopNestingLevel As Integer
      Public ExpressionType As String
   End Class

   Private Structure NestingLevelInfo
      Public Keyword As String
      Public UnreachableCode As Boolean
      Public AllPathsReturn As Boolean
   End Structure

   Protected PendingColonDelimiter As Boolean

#Region "Code generation"

   ' checks if a symbol is explicitly assigned to within the same block
   Private Function IsSymbolAssigned(statIndex As Int32, symbol As VBSymbol, Optional ByRef passedToRefParam As Boolean = False) As Boolean
      ' check the rest of the block 
      Dim regex As New Regex("\b" & symbol.Name & "\b", RegexOptions.IgnoreCase)
      ' Scanning starts at statIndex itself and stops at the first statement that settles the
      ' answer; the symbol counts as assigned only if a plain assignment comes before any read of
      ' it.
      For i% = statIndex To ProjectItem.Statements.Count - 1
         Dim logStat As VBStatement = ProjectItem.Statements(i)
         If logStat.IsRemarkOrEmpty(True) Then Continue For
         Select Case logStat.Keyword
            ' Any branch, loop, jump, block end or exit ends the scan with False, since code after
            ' it may not run on every path or may be reached first by another path.
            Case "if", "if§", "select case", "do", "do while", "do until", "while", "for", "for each"
               Return False
            Case "label§", "goto", "gosub", "on goto", "on gosub", "on error"
               Return False
            Case "end if", "end select", "loop", "next", "wend", "end with", "return"
               Return False
            Case "end sub", "end function", "end property"
               Return False
            Case "exit sub", "exit function", "exit property"
               Return False
            Case "input", "line input", "get"
               ' the INPUT statement can assign a value
               If logStat.Arguments.Count >= 2 AndAlso logStat.Arguments(1).Symbol Is symbol Then
                  ' ByRef flag is only ever set to True here and below, never reset, so callers
                  ' must clear it before calling.
                  passedToRefParam = True
                  Return True
               End If
            Case "redim", "redim preserve"
               ' REDIM[ PRESERVE] symbol <- ...
               For Each argument As VBArgument In logStat.Arguments
                  If argument.Operands.Count > 0 AndAlso argument.Operands(0).Symbol Is symbol Then
                     passedToRefParam = True : Return True
                  End If
               Next
            Case "let", "let§", "set"
               ' LET/SET symbol <- ...
               If logStat.Arguments.Count >= 2 AndAlso logStat.Arguments(0).Symbol Is symbol Then
                  ' if the right part does not use it, it's OK
                  If logStat.Arguments(1).FindSymbol(symbol, True) < 0 Then Return True
               End If
            Case "lset", "rset"
               ' LSET/RSET symbol <- ...
               If logStat.Arguments.Count > 0 AndAlso logStat.Arguments(0).Symbol Is symbol Then
                  passedToRefParam = True : Return True
               End If
         End Select
         ' no more checks necessary if the statement has already the symbol name (which cannot be an explicit assignment)
         If regex.IsMatch(logStat.CodeText) Then Return False
      Next

      Return False
   End Function

   ' checks if a preceding statement can be merged into the current statement
   Private Function CanBeMerged(exprSymbols As VBSymbolCollection, varSymbols As VBSymbolCollection, usedSymbols As VBSymbolCollection) As Boolean
      ' With no assigned symbols there is nothing the moved expression could conflict with.
      If varSymbols.Count = 0 Then Return True

      ' (test if some variables are referenced within the same expression)  
      Dim isProperty As Boolean = False
      Dim isVariable As Boolean = False
      For Each varSymbol As VBSymbol In varSymbols
         If varSymbol.IsKindOf(SymbolKind.Function, SymbolKind.Property, SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then
            isProperty = True
         ElseIf varSymbol.IsKindOf(SymbolKind.ClassVar, SymbolKind.TypeItem) Then
            isVariable = True
         End If
      Next

      For Each varSymbol As VBSymbol In exprSymbols
         ' Merging is refused if the expression reads any symbol the statements in between assign.
         If varSymbols.Contains(varSymbol) Then Return False
         Select Case varSymbol.Kind
            Case SymbolKind.LocalVar, SymbolKind.Parameter
               'always OK
            Case SymbolKind.TypeItem, SymbolKind.ClassVar
               ' Fields and type members may be changed by a property or function call among the
               ' assigned symbols.
               If isProperty Then Return False
            Case SymbolKind.Function, SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet, SymbolKind.Property
               ' Calls in the expression may read or change fields, so any field, type member,
               ' property or function among the assigned symbols blocks the merge.
               If isVariable Then Return False
               If isProperty Then Return False
         End Select
      Next

      Return True
   End Function

#End Region

   Public Sub AppendWarning(warningID As VB6WarningID, ParamArray args As Object())
      If VBWarning.CheckWarningIsEnabled(warningID, ProjectItem.PeekSymbol()) Then
         Dim txt As String = VBWarning.GetRemarkText(Nothing, warningID, 0, args)
         ' ignore duplicate warnings
         If Not PendingWarnings.ToString.Contains(txt) Then PendingWarnings.Append(txt)
      End If
   End Sub

   ' changes the code builder for a region of code that is to be generated independently
   Private Sub SetCodeBuilder(sbCode As StringBuilder, Optional indentLevel As Int32 = -1)
      Me.CodeBuilder = sbCode
      ' A negative indentLevel keeps the current indentation.
      If indentLevel >= 0 Then Me.CodeIndentLevel = indentLevel
   End Sub

   Private Sub EmitCode(text As String, ParamArray args As Object())
      If Me.OutputMode <> MigrationMode.Off AndAlso Me.CurrentBlockRemoveMode <> MigrationMode.On Then
         If Me.OutputMode = MigrationMode.Remarks OrElse Me.CurrentBlockRemoveMode = MigrationMode.Remarks OrElse Me.RemarkMethodBody Then
            text = OutputCode.FormatCode(text, args)
            text = PrefixIgnored(text, True, True)
         End If

         OutputCode.AppendCode(Me.CodeBuilder, Me.CodeIndentLevel, text, args)
         ' Remembered so that warnings emitted next start on a new line instead of following a
         ' colon.
         Me.PendingColonDelimiter = text.EndsWith(": ")
      End If
   End Sub

   Private Function GetCodeText() As String
      ' ensure there are no more than two consecutive empty lines
      Dim text As String = Regex.Replace(Me.CodeBuilder.ToString, "\r\n\s*\r\n\s*\r\n", vbCrLf & vbCrLf)
      ' reset StringBuilder
      Me.CodeBuilder.Length = 0
      ' return modified code 
      Return text
   End Function

   Private Sub EmitPendingWarnings(outputText As String)
      If Me.PendingIconWarning Then
         ' warn if the generated code doesn't convert the icon to a bitmap
         If Not Regex.IsMatch(outputText, "(\bIconToBitmap6\()|(\.ToBitmap\b)", RegexOptions.IgnoreCase) Then AppendWarning(VB6WarningID.IconToBitmap)
         Me.PendingIconWarning = False
      End If

      If Me.PendingWarnings.Length > 0 AndAlso Me.OutputMode = MigrationMode.On AndAlso Not Me.IgnoreNextStatement AndAlso Not Me.RemarkMethodBody Then
         If Me.PendingColonDelimiter Then EmitCode("§n")
         EmitCode(Me.PendingWarnings.ToString)
      End If

      ' Warnings are cleared even when suppressed, so they never carry over to the next statement.
      Me.PendingWarnings.Length = 0
   End Sub

End Class
