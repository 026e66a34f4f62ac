' Turns the statements of one VB6 project item into expression trees. Each statement's argument
' text is parsed into VBArgument nodes, names are resolved to VBSymbols, and symbols are linked to
' the scope that uses them. Parse is the entry point: it pushes the item's symbol as the current
' scope, parses BeforeStatements and then Statements, pops the scope and finally derives the
' interface list. ParseStatementCore dispatches on the statement keyword: procedure, Enum and Type
' headers push a scope symbol, their trailers pop it, and With pushes an argument that leading
' dots and bangs later read. ParseArgument is an operator-precedence parser working on a symbol
' stack and an operand stack; every other parsing method calls it, and it calls itself for nested
' argument lists.
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Public Class ExpressionParser

	''' <summary>
	''' Set once by the constructor. Solution is reached through Project, so an item passed in must
	''' already belong to a project that has a solution.
	''' </summary>
	Public ReadOnly ProjectItem As VBProjectItem, Project As VBProject, Solution As VBSolution

	''' <summary>
	''' Classifies a whole token as a literal: quoted string, #...# date, decimal integer, &amp;H
	''' hex, &amp;O octal or a decimal number with an optional type character. Because the int and
	''' dec alternatives accept anything after the first digit, any token that starts with a digit,
	''' optionally after a sign or #, counts as a literal. For example, the file number "#1"
	''' matches, and ParseArgument then strips the # with IsFileNumber.
	''' </summary>
	Private Shared reLiteral As New Regex("^((?<string>"".*?"")|(?<date>#.+?#)|(?<int>[#+-]?\d.*[%&]?)|(?<hex>&H[0-9A-F]+[%&]?)|(?<oct>&O[0-7]+[%&]?)|(?<dec>[+-]?\.?\d.*[!#@]?))$", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
	''' <summary>
	''' Words that end an argument when an operand is not expected. For example, "then" closes the
	''' condition of an If and "step" closes the upper bound of a For. When an operand is expected,
	''' for example right after an operator, the same word is read as an ordinary token.
	''' </summary>
	Private Shared SentinelTokens As String() = {",", "then", "else", "elseif", "end", "to", "goto", "gosub", "in", "as", "for", "step"}

	Private DelegateTargets As New VBSymbolCollection

	''' <summary>
	''' Caches the item's project and that project's solution, so later code reaches the shared
	''' tables (GlobalClasses, MethodOverloads) without walking up the object graph.
	''' </summary>
	Public Sub New(item As VBProjectItem)
		Me.ProjectItem = item
		Me.Project = item.Project
		Me.Solution = Project.Solution
	End Sub

	''' <summary>
	''' Set to True by ParseArgument while it parses compiler-directive arguments, for example when
	''' Abs, Sgn, Len or LenB is used, or when an unknown constant name starts with "vb". Nothing in
	''' this class resets it to False.
	''' </summary>
	Public InvalidCompileTimeExpression As Boolean = False

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Sub ResolveSymbolTypes()
		' Starts the type resolution at the item's own symbol and recurses through all of its
		' nested symbols.
		ResolveSymbolType(ProjectItem.Symbol, True)
	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Sub ResolveSymbolType(symbol As VBSymbol, recurse As Boolean)

		' Variables, parameters, constants, functions, components, Property Get and type items are
		' left unchanged here. Only Property, Literal and EnumItem symbols get their TypeSymbol
		' looked up from TypeName.
		Select Case symbol.Kind
			Case SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Const, SymbolKind.Function, SymbolKind.Component, SymbolKind.PropertyGet, SymbolKind.TypeItem

			Case SymbolKind.Property, SymbolKind.Literal, SymbolKind.EnumItem
				symbol.TypeSymbol = ProjectItem.FindTypeSymbol(symbol.TypeName, Nothing)
				' When the type name can't be resolved and isn't a framework name, the Stop
				' statement breaks into the debugger if VB6SpecialMethods.ConditionalBreak(0)
				' returns True. TypeSymbol stays Nothing in that case.
				If symbol.TypeSymbol Is Nothing AndAlso Not ParseHelpers.IsFrameworkName(symbol.TypeName, False) AndAlso VB6SpecialMethods.ConditionalBreak(0) Then Stop
		End Select

		' The recursion is depth-first and passes recurse on unchanged, so one call from the item
		' symbol reaches every nested symbol.
		If recurse AndAlso symbol.HasSymbols Then
			For Each symb In symbol.Symbols
				ResolveSymbolType(symb, recurse)
			Next
		End If

	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Sub UpdateInterfaceList()

		' Runs after all statements are parsed, so it sees the flags that parsing set, such as
		' RenderMode changes and RequiresVariablesCleanUp. An item that generates an interface
		' lists an interface with its own name.
		If ProjectItem.GeneratesInterface Then
			ProjectItem.ImplementedInterfaces.Add(ProjectItem.Name)
			ProjectItem.Symbol.SetModifiers(SymbolModifiers.MissingAs)
			' The class-suffix modifier is added unless the item renders only as an interface.
			If ProjectItem.RenderMode <> ClassRenderMode.Interface Then ProjectItem.Symbol.SetModifiers(SymbolModifiers.UseClassSuffix)
		End If

		' A persistable component is marked serializable and lists ISerializable.
		If ProjectItem.Component.IsPersistable Then
			ProjectItem.IsSerializable = True
			ProjectItem.ImplementedInterfaces.Add("System.Runtime.Serialization.ISerializable")
		End If

		' An item with a non-empty NewEnumMember is enumerable.
		If ProjectItem.NewEnumMember.Length > 0 Then
			ProjectItem.ImplementedInterfaces.Add("System.Collections.IEnumerable")
		End If

		If ProjectItem.Component.IsDataSourceClass Then
			ProjectItem.ImplementedInterfaces.Add("IVB6DataSourceClass")
		End If

		If ProjectItem.Component.IsSimpleBoundClass Then
			ProjectItem.ImplementedInterfaces.Add("IVB6SimpleBoundClass")
		End If

		If ProjectItem.RendersAsPushButtonControl Then
			ProjectItem.ImplementedInterfaces.Add("System.Windows.Forms.IButtonControl")
		End If

		' A terminate handler, or variables that need clean-up, make the symbol disposable. Only
		' items of Class kind also get ImplementsIDisposable.
		If ProjectItem.SubTerminateName IsNot Nothing OrElse ProjectItem.Symbol.RequiresVariablesCleanUp Then
			ProjectItem.Symbol.SetModifiers(SymbolModifiers.Disposable)
			If ProjectItem.Kind = ProjectItemKind.Class Then ProjectItem.ImplementsIDisposable = True
		End If

	End Sub

	' ------------------------------------------------------------------------------------------------------------------------
	Public Sub Parse()

		' The item symbol is the scope for module-level statements, so PeekSymbol is never empty
		' while statements are parsed and MarkAsReferenced can record who refers to what.
		ProjectItem.PushSymbol(ProjectItem.Symbol, True)

		' With blocks never span items, so a stack left over from another parse must not leak into
		' this one.
		ProjectItem.WithStack.Clear()

		' BeforeStatements are parsed first, so their declarations are in place before the main
		' statement list is parsed.
		For i = 0 To ProjectItem.BeforeStatements.Count - 1
			ParseStatement(ProjectItem.BeforeStatements, i)
		Next

		For i = 0 To ProjectItem.Statements.Count - 1
			ParseStatement(ProjectItem.Statements, i)
			' Runs after each main statement. ParseStatement lets UserCanceledException through,
			' so a cancellation stops the whole parse instead of being swallowed per statement.
			ParseHelpers.CheckEscapeKeyIsPressed(i)
		Next

		' Balances the push at the start of Parse.
		ProjectItem.PopSymbol()

		' Must come last, because the flags it reads are set while the statements are parsed.
		UpdateInterfaceList()

	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Sub ParseStatement(statements As List(Of VBStatement), ByRef statIndex As Integer)

		' Every exception except UserCanceledException is swallowed, so one statement that can't
		' be parsed doesn't stop the rest of the item. That statement may be left with only some
		' of its arguments.
		Try
			ParseStatementCore(statements, statIndex)
		Catch ex As UserCanceledException
			Throw ex
		Catch ex As Exception
			' A swallowed exception breaks into the debugger only when
			' VB6SpecialMethods.ConditionalBreak(2) returns True.
			If VB6SpecialMethods.ConditionalBreak(2) Then Stop
		End Try

	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Sub ParseStatementCore(statements As List(Of VBStatement), ByRef statIndex As Integer)
		Dim argument, condition As VBArgument, arguments As List(Of VBArgument)
		Dim statement As VBStatement = statements(statIndex)
		Dim keyword = statement.Keyword
		Dim text As String = statement.CodeText, delimiter As String = statement.Delimiter
		' statSymbol is the scope before this statement runs. A header that pushes a new scope
		' still passes the outer scope to UpdateCodeBlockStack. firstSymbol is Nothing when the
		' statement declares no symbols.
		Dim statSymbol = ProjectItem.PeekSymbol, firstSymbol As VBSymbol = If(statement.HasSymbols, statement.Symbols(0), Nothing)
		Dim origKeyword As String = Nothing
		' index is the shared cursor. Each ParseArgument call moves it past the tokens it consumed
		' and past the separator that ended the argument.
		Dim tokens As String() = statement.GetArgumentTokens(False), index As Integer = 0
		Dim implementedSymbol As VBSymbol, implItem As VBProjectItem

		argument = Nothing : arguments = Nothing

		' Keywords that end in § are internal statement kinds, not VB6 keywords.
		Select Case keyword
			Case "pragma§"
				ProcessPragma(statement.CodeText, statSymbol)

				' ------------------------------------------------------------------------------------------------------------ class header
			Case "implements"
				' The implemented class is marked as used. If it renders as a plain class, it is
				' promoted to ClassAndInterface so that an interface is also generated for it;
				' other render modes are kept.
				implementedSymbol = ProjectItem.FindSymbol(statement.ArgumentText, Nothing, True, Nothing, "")
				If implementedSymbol IsNot Nothing Then
					MarkAsReferenced(implementedSymbol, False)
					implItem = implementedSymbol.GetProjectItem(False)
					If implItem IsNot Nothing AndAlso implItem.RenderMode = ClassRenderMode.Class Then implItem.RenderMode = ClassRenderMode.ClassAndInterface
				End If

			Case "enum", "type"
				' The Enum or Type symbol becomes the scope for its items until "end enum" or "end
				' type" pops it.
				ProjectItem.PushSymbol(firstSymbol, False)

				' ------------------------------------------------------------------------------------------------------------ procedure header
			Case "sub", "function", "property get", "property let", "property set"

				Dim prmSymbol As VBSymbol, retvalSymbol As VBSymbol, paramType As VBSymbol
				Dim implicitArrays As List(Of VBSymbol), referencingSymbol As VBSymbol
				Dim propSymbol As VBSymbol, propName As String

				' statement.Symbols holds the procedure and its parameters. Each type is marked as
				' used. An optional parameter whose default is an identifier, for example
				' "Optional x = MAX_ITEMS", also marks that constant, so it is kept.
				For Each prmSymbol In statement.Symbols
					MarkAsReferenced(prmSymbol.EvalTypeSymbol(ProjectItem), False)
					If prmSymbol.IsOptionalParameter AndAlso prmSymbol.Value IsNot Nothing AndAlso ParseHelpers.IsIdentifierName(prmSymbol.Value.ToString) Then
						Dim constSymbol = ProjectItem.FindSymbol(prmSymbol.Value.ToString, Nothing, False, Nothing, "")
						If constSymbol IsNot Nothing Then MarkAsReferenced(constSymbol, False)
					End If
				Next

				If IsAnyOf(statement.Keyword, "function", "property get") Then

					firstSymbol.ProcessArrayBoundsPragma()

					retvalSymbol = ProjectItem.FindSymbol(firstSymbol.TypeName, Nothing, True, Nothing, "")
					If retvalSymbol IsNot Nothing Then MarkAsReferenced(retvalSymbol, False)

				End If

				' A method whose name contains an underscore may be an event handler. When
				' FindEventSourceName maps it to a source name, the WithEvents variable of that
				' name is marked referenced.
				If firstSymbol.IsMethod(True) AndAlso firstSymbol.Name.Contains("_") Then

					Dim eventName As String = Nothing
					propName = ProjectItem.FindEventSourceName(firstSymbol, eventName, False)
					If propName IsNot Nothing Then
						propSymbol = ProjectItem.WithEventsSymbols(propName)
						If propSymbol IsNot Nothing Then MarkAsReferenced(propSymbol, False)
					End If

				End If

				implicitArrays = New List(Of VBSymbol)

				For Each prmSymbol In firstSymbol.Symbols
					If Not prmSymbol.IsArray Then Continue For
					If prmSymbol.Kind = SymbolKind.Parameter AndAlso Not prmSymbol.TestModifiers(SymbolModifiers.ParamArray) Then
						prmSymbol.ProcessArrayBoundsPragma()
					ElseIf prmSymbol.TestModifiers(SymbolModifiers.ImplicitlyDeclared) Then
						retvalSymbol = Project.FindPublicSymbol(prmSymbol.Name)
						If retvalSymbol IsNot Nothing AndAlso retvalSymbol.IsArray Then
							implicitArrays.Add(prmSymbol)
							If retvalSymbol.IsArrayWithUnknownRank Then retvalSymbol.Value = prmSymbol.Value
						Else
							prmSymbol.ProcessArrayBoundsPragma()
						End If
					End If
				Next

				' Removal happens in a second loop, because removing items from a List while a For
				' Each runs over it throws InvalidOperationException.
				For Each prmSymbol In implicitArrays
					firstSymbol.Symbols.Remove(prmSymbol)
				Next

				' Stores the index of the first body statement of the initialize procedure for
				' later use by the project item.
				If EndsWithAnyOf(firstSymbol.NetName, "_initialize_vb6") Then
					ProjectItem.InitializeStatementIndex = statIndex + 1
				End If

				' The procedure symbol becomes the scope for its body, so implicit variables and
				' references are recorded against it until the matching End statement.
				ProjectItem.PushSymbol(firstSymbol, False)

				' ------------------------------------------------------------------------------------------------------------ procedure trailer

			Case "end sub", "end function", "end property", "end enum", "end type"
				' One pop for every trailer kind. It matches the push of a procedure, Enum or Type
				' header.
				ProjectItem.PopSymbol()

				' ------------------------------------------------------- type, enum, var, const declarations
			Case "public", "private", "dim", "static"
				For Each typeSymbol In statement.Symbols
					ConvertSymbolIndices(typeSymbol)
					typeSymbol.ProcessArrayBoundsPragma()
					If typeSymbol.IsArray() AndAlso typeSymbol.IsFixedString Then typeSymbol.SetModifiers(SymbolModifiers.UseVB6FixedStringNN)
				Next

			Case "enumitem§"
				' An enum item without an explicit value (Nothing or empty text) gets no argument.
				' Otherwise the value text is parsed on its own as a scalar expression.
				If firstSymbol.Value IsNot Nothing AndAlso firstSymbol.Value.ToString.Length > 0 Then
					Dim itemArgument As VBArgument = ParseArgument(ParseHelpers.GetTokens(firstSymbol.Value.ToString, False), 0, ArgumentKind.Scalar, 0)
					statement.Arguments.Add(itemArgument)
				End If

			Case "typeitem§"
				ConvertSymbolIndices(firstSymbol)
				If firstSymbol.IsArray Then
					firstSymbol.ProcessArrayBoundsPragma()
				ElseIf firstSymbol.IsFixedString AndAlso firstSymbol.GetBooleanPragma("usesystemstring", False) Then
					firstSymbol.SetModifiers(SymbolModifiers.UseSystemString)
				End If

			Case "redim", "redim preserve"
				' ParseIndices returns one argument for each array in the ReDim list.
				arguments = ParseIndices(tokens, index)

			Case "const", "const§"
				' Adds one argument per constant, in declaration order, each parsed from the
				' constant's value text.
				For Each symb In statement.Symbols
					Dim constArgument As VBArgument = ParseArgument(ParseHelpers.GetTokens(symb.Value.ToString, False), 0, ArgumentKind.Scalar, 0)
					statement.Arguments.Add(constArgument)
				Next

				' ------------------------------------------------------- control flow with a single argument at the start
			Case "select case", "while", "do while", "do until", "loop while", "loop until"
				argument = ParseArgument(tokens, index, ArgumentKind.Scalar, 0)

			Case "case"
				' Comparison prefixes such as "Is" or ">=" are skipped, so only the compared
				' values are stored. "To" also ends an argument, so "Case 1 To 5, 9" yields three
				' arguments: 1, 5 and 9.
				arguments = New List(Of VBArgument)

				Do
					Do While IsAnyOf(tokens(index), "Is", "=", "<>", "<", "<=", ">", ">=")
						index += 1
					Loop
					arguments.Add(ParseArgument(tokens, index, ArgumentKind.Scalar, 0))
					' Stops when ParseArgument has consumed the last token. Otherwise the loop
					' goes on until the cursor reaches an empty token or a ": " token.
					If index > tokens.Length - 1 Then Exit Do
				Loop Until IsAnyOf(tokens(index), "", ": ")

			Case "call"
				argument = ParseArgument(tokens, index, ArgumentKind.Object, 0)
				' Calls that raise errors 383, 387 or 394 mark the current procedure as a
				' runtime-only property.
				CheckErrRaise(statement.Text)

			' An implicit call such as "Foo a, b" is rewritten to "Foo(a, b)". The first space
			' token becomes "(" and ")" is appended, so the arguments are parsed as a call.
			Case "call§"
				' rebuild the tokens so that the first space becomes an opening parenthesis
				Dim callTokens As String() = statement.GetTokens(True)
				' "Print #n," with nothing after the comma gets an empty string literal appended,
				' so the rebuilt call has a last argument.
				If IsAnyOf(callTokens(0), "Print") AndAlso callTokens.Length = 5 AndAlso Regex.IsMatch(statement.CodeText, "^Print\s*#\w+,\s*$", RegexOptions.IgnoreCase) Then
					callTokens = ParseHelpers.GetTokens(statement.CodeText & " """"", True)
				End If
				Dim index2 = ParseHelpers.FindToken(callTokens, 0, {" "})
				' If no space token is found, as with a call that has no arguments, the original
				' tokens are parsed unchanged.
				If index2 > 0 Then
					callTokens(index2) = "("
					Dim code = String.Join("", callTokens) & ")"
					tokens = ParseHelpers.GetTokens(code, False)
					index = 0
				End If

				argument = ParseArgument(tokens, index, ArgumentKind.Object, 0)
				CheckErrRaise(statement.Text)

			Case "event"
				' The delegate name itself isn't used here. The call is made for its side effect
				' of reporting whether delegates from the VB6 library are needed.
				If TranslateHelpers.UseCSharp OrElse ProjectItem.GenerateEventDispatchers Then
					Dim usesVB6LibDelegates As Boolean = False
					Dim delegateSignature As String = Nothing
					Dim delegateTypeName = ProjectItem.GetEventDelegateName(firstSymbol, True, usesVB6LibDelegates, delegateSignature)
					If usesVB6LibDelegates Then
						ProjectItem.UsesVB6LibraryDelegates = True
					End If
				End If

			Case "raiseevent"
				' The RaiseEvent kind makes ParseArgument resolve the first name against the
				' item's EventSymbols.
				argument = ParseArgument(tokens, index, ArgumentKind.RaiseEvent, 0)

			Case "if§", "if", "elseif"
				argument = ParseArgument(tokens, index, ArgumentKind.Scalar, 0)

			Case "on error"
				' For "On Error Resume Next" the key group is "Resume" and the label is "Next".
				' For "On Local Error GoTo Handler" the key is "GoTo" and the label is "Handler".
				' If the text doesn't match, both groups are empty strings.
				Dim errMatch = Regex.Match(statement.CodeText, "^\s*On\s+(Local\s+)?Error\s+(?<key>\S+)\s+(?<label>\S+)\s*$", RegexOptions.IgnoreCase)
				Dim errMode = errMatch.Groups("key").Value
				Dim errLabel = errMatch.Groups("label").Value
				Dim procInfo = ProjectItem.GetProcInfo(statSymbol)

				If IsAnyOf(errMode, "resume") Then
					procInfo.HasOnErrorResumeNext = True
					' Resume Next inside an open code block, or in a procedure with GoTo
					' statements, rules out a try/catch rendering.
					If ProjectItem.CodeBlockStack.Count > 0 OrElse procInfo.HasGotos Then procInfo.CanUseTryCatch = False
				ElseIf IsAnyOf(errLabel, "0", "-1") Then
					Dim skipped As Boolean = False
					Dim nextKeyword As String = statements(ProjectItem.FindNextExecutableStatementIndex(statIndex, ProjectItem.InsideSingleLineIf, False, skipped)).Keyword
					If Regex.IsMatch(nextKeyword, "^(exit|end)\s+(sub|function|property)$") Then
						statement.Keyword = "remarked§"
					Else
						procInfo.CanUseTryCatch = False
					End If
				Else
					' The first handler label is stored. Any later On Error GoTo in the same
					' procedure, even to the same label, disables try/catch and marks the label as
					' referenced.
					If String.IsNullOrEmpty(procInfo.OnErrorLabel) Then
						procInfo.OnErrorLabel = errLabel
					Else
						procInfo.CanUseTryCatch = False
						procInfo.GetLabelInfo(errLabel).IsReferenced = True
					End If
					If ProjectItem.CodeBlockStack.Count > 0 OrElse procInfo.HasGotos Then procInfo.CanUseTryCatch = False
				End If

			Case "resume"
				Dim procInfo = ProjectItem.GetProcInfo(statSymbol)
				procInfo.HasResumes = True
				' The token lists here end with an empty token, so "Resume Handler" has two
				' tokens. Bare "Resume", "Resume Next" and a Resume to the On Error label itself
				' all disable try/catch. Any other target is registered as a label jump.
				If tokens.Length > 1 AndAlso Not IsAnyOf(tokens(0), "Next", procInfo.OnErrorLabel) Then
					procInfo.RegisterLabel(tokens(0), statement.Keyword)
				Else
					procInfo.CanUseTryCatch = False
				End If

				' ------------------------------------------------------- labeled statement
			Case "label§"
				Dim labelName As String = statement.GetLabelName()
				Dim procInfo = ProjectItem.GetProcInfo(statSymbol)
				' Records where the label sits, so GoTo, GoSub and Resume targets can be matched
				' to statement positions.
				procInfo.AddLabel(labelName, statIndex, ProjectItem)

				' ------------------------------------------------------- goto, gosub
			Case "goto", "gosub"
				ProjectItem.GetProcInfo(statSymbol).RegisterLabel(tokens(0), statement.Keyword)

			Case "on goto", "on gosub"
				Dim targetSymbol As VBSymbol
				arguments = New List(Of VBArgument)
				' The selector expression is the first argument. It ends at a separator or
				' sentinel word.
				arguments.Add(ParseArgument(tokens, index, ArgumentKind.Scalar, 0))
				Dim procInfo = ProjectItem.GetProcInfo(statSymbol)

				' Every second token from the cursor is read as a label name, which skips the
				' commas between the labels. Each label becomes a LabeledStatement operand and is
				' also registered with the procedure.
				For i = index To tokens.Length - 1 Step 2
					targetSymbol = New VBSymbol(tokens(i), SymbolKind.LabeledStatement, Nothing, Nothing)
					arguments.Add(New VBArgument(targetSymbol, ArgumentKind.Scalar))
					procInfo.RegisterLabel(tokens(i), statement.Keyword)
				Next

				' ------------------------------------------------------- blocks header
			Case "for"
				' "For i = 1 To 10 Step 2" yields [i, 1, 10, 2]. The assignment ends at "To", and
				' the remaining arguments are split by the sentinel "Step".
				arguments = ParseAssignment(tokens, index, ArgumentKind.Scalar)
				arguments.AddRange(ParseArguments(tokens, index, ArgumentKind.Scalar, 0))

			Case "for each"
				' "For Each x In coll" yields [x, coll], because "In" is a sentinel word.
				arguments = ParseArguments(tokens, index, ArgumentKind.Object, 0)

			Case "with"
				argument = ParseArgument(tokens, index, ArgumentKind.Object, 0)
				' Leading "." and "!" tokens inside the block read this argument through
				' WithStack.Peek until "end with" pops it.
				ProjectItem.WithStack.Push(argument)

				' ------------------------------------------------------- block trailer

			Case "end with"
				ProjectItem.WithStack.Pop()

				' ------------------------------------------------------- assignments
			Case "let§", "let", "lset", "rset"
				' ParseAssignment may change rhKind to Object, for example when the right side is
				' New or Nothing. The statement is then rewritten as a Set.
				Dim rhKind = ArgumentKind.Scalar
				arguments = ParseAssignment(tokens, index, rhKind)
				If rhKind = ArgumentKind.Object Then

					' replace "let" by "set"
					statement.Keyword = "set"
					arguments(0).GetRightmostOperand(Nothing).Symbol.SetModifiers(SymbolModifiers.HasCallbackParameters)
				End If

				Dim lhs = arguments(0).GetRightmostOperand(Nothing)
				Dim rhs = arguments(1).GetRightmostOperand(Nothing)
				Dim lhSymbol = lhs.Symbol
				Dim rhSymbol = rhs.Symbol

				If rhs.SymbolIsArray AndAlso lhs.SymbolIsArray Then

					Dim rhRank = rhSymbol.GetArrayRankPragma(-1)
					Dim lhRank = lhSymbol.GetArrayRankPragma(-1)
					If lhRank = 0 AndAlso rhRank > 1 Then
						lhSymbol.SetArrayRank(rhRank)
					ElseIf lhRank > 1 AndAlso rhRank = 0 Then
						rhSymbol.SetArrayRank(lhRank)
					End If
				End If

			Case "set"
				arguments = ParseAssignment(tokens, index, ArgumentKind.Object)
				' The assigned symbol gets the same HasCallbackParameters flag as a Let that was
				' turned into a Set.
				arguments(0).GetRightmostOperand(Nothing).Symbol.SetModifiers(SymbolModifiers.HasCallbackParameters)

			Case "open"
				arguments = ParseOpenStatement(tokens, index)

			Case "close", "width", "erase", "sendkeys", "input", "line input"
				arguments = ParseArguments(tokens, index, ArgumentKind.Scalar, 0)

			Case "error"
				' "Error.Clear" gets no arguments. Every other Error statement has its arguments
				' parsed as scalars.
				If Not statement.CodeText.ToLower.Contains("error.clear") Then arguments = ParseArguments(tokens, index, ArgumentKind.Scalar, 0)

			Case "name"
				arguments = ParseArguments(tokens, index, ArgumentKind.Scalar, 0)
				ProjectItem.RequiresVBAlias = True

			Case "lock", "unlock"
				arguments = ParseArguments(tokens, index, ArgumentKind.Scalar, 0)
				' When exactly three arguments were parsed and the middle one is the missing-value
				' placeholder, that placeholder is replaced by the literal 1.
				If arguments.Count = 3 AndAlso arguments(1).Symbol Is VBSymbol.MissingValueSymbol Then arguments(1).Symbol = New VBSymbol("1", SymbolKind.Literal, 1, GetType(Integer))

			Case "get", "put"
				' The statement is rewritten as "Get(args)" or "Put(args)", so the file number,
				' record number and variable become operands of one call argument.
				tokens = ParseHelpers.GetTokens(OutputCode.FormatCode("§0(§1)", statement.Keyword, statement.ArgumentText), False)
				arguments = ParseArguments(tokens, index, ArgumentKind.Scalar, 0)
				' If the second operand's type is a user-defined Type, that type is flagged as
				' needing Get/Put support.
				If arguments.Count > 0 AndAlso arguments(0).Operands.Count >= 2 AndAlso arguments(0).Operands(1).Symbol IsNot Nothing Then
					Dim multiValueArg As VBSymbol = arguments(0).Operands(1).GetRightmostOperand(Nothing).Symbol.TypeSymbol
					If multiValueArg IsNot Nothing AndAlso multiValueArg.Kind = SymbolKind.Type Then multiValueArg.SetTypeGetPutSupport()
				End If

			Case "load", "unload"
				arguments = ParseArguments(tokens, index, ArgumentKind.Object, 0)

		End Select

		' At most one of the two results is set. Statements that set neither add no arguments.
		If argument IsNot Nothing Then
			statement.Arguments.Add(argument)
		ElseIf arguments IsNot Nothing Then
			statement.Arguments.AddRange(arguments)
		End If

		' ------------------------------------------------------- maintain the codeblock stack
		ProjectItem.UpdateCodeBlockStack(statements, statIndex, statSymbol, True)

	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Sub ConvertSymbolIndices(symb As VBSymbol)
		' First records that the current scope uses the symbol's type. For a fixed-length string
		' whose size is a named constant, such as "String * MAX_LEN", it records the constant
		' instead.
		Dim exprTokens As String(), indices As VBArgument()

		If Not symb.IsFixedString Then
			Dim symbType = symb.EvalTypeSymbol(ProjectItem)
			If symbType IsNot Nothing Then symbType.AddReferencingSymbol(ProjectItem.PeekSymbol)
		ElseIf Not IsNumeric(symb.FixedStringSize) Then
			Dim symbType = ProjectItem.FindSymbol(symb.FixedStringSize, Nothing, False, Nothing, "")
			If symbType IsNot Nothing Then symbType.AddReferencingSymbol(ProjectItem.PeekSymbol)
		End If

		' Scalars and arrays declared without bounds keep their Value as it is.
		If Not symb.IsArray Then Exit Sub
		If symb.IsUnitializedArray Then Exit Sub

		' Value holds one bound-expression string per dimension and is replaced by the parsed
		' arguments. The DirectCast needs the string form, so this must run only once per symbol.
		exprTokens = DirectCast(symb.Value, String())
		indices = New VBArgument(exprTokens.Length - 1) {}
		For i = 0 To exprTokens.Length - 1
			indices(i) = ParseArgument(ParseHelpers.GetTokens(exprTokens(i), False), 0, ArgumentKind.Scalar, 0)
		Next

		symb.Value = indices

	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Function ParseIndices(tokens As String(), ByRef index As Integer) As List(Of VBArgument)
		Dim indices As New List(Of VBArgument), newIndex As VBArgument, unnamedIndex As VBArgument, argument As VBArgument, boundArgument As VBArgument, subindexSymbol As VBSymbol, arrSymbol As VBSymbol

		' The cursor is moved back one step because each pass moves it forward one step. The first
		' pass thus starts at the original position and later passes skip the comma between
		' arrays.
		index -= 1
		Do
			' we use the empty symbol as an argument object to pass an array with the subargument or subrange to the array handler
			newIndex = New VBArgument(VBSymbol.EmptySymbol, ArgumentKind.Scalar)
			indices.Add(newIndex)

			index += 1
			' The ReDim kind makes ParseArgument stop at the "(" after the array name, leaving the
			' cursor on the first bound.
			argument = ParseArgument(tokens, index, ArgumentKind.ReDim, 0)
			newIndex.Operands.Add(argument)

			unnamedIndex = New VBArgument(VBSymbol.EmptySymbol, ArgumentKind.Scalar)
			newIndex.Operands.Add(unnamedIndex)

			Do
				' get the low value
				boundArgument = ParseArgument(tokens, index, ArgumentKind.Scalar, 0)

				' A bound that was ended by "To" is the lower bound, and the upper bound follows.
				' For "a(1 To 5, 10)" the pairs are [1, 5] and [OptionBase, 10].
				If EqualStrings(tokens(index - 1), "to") Then
					' add the low value and the high value
					unnamedIndex.Operands.Add(boundArgument)
					unnamedIndex.Operands.Add(ParseArgument(tokens, index, ArgumentKind.Scalar, 0))
				Else
					' add the option base as the low value
					subindexSymbol = New VBSymbol(ProjectItem.OptionBase, SymbolKind.Literal, Nothing, GetType(Integer))
					unnamedIndex.Operands.Add(New VBArgument(subindexSymbol, ArgumentKind.Scalar))
					unnamedIndex.Operands.Add(boundArgument)
				End If

			Loop While tokens(index - 1) <> ")"

			arrSymbol = argument.GetRightmostOperand(Nothing).Symbol
			' An array of unknown rank takes its rank from the number of bound pairs; the example
			' above gives 4 \ 2 = 2.
			If arrSymbol.IsArrayWithUnknownRank Then arrSymbol.Value = unnamedIndex.Operands.Count \ 2

			' Moves to the next comma, colon or end of the statement. Only a comma starts another
			' array in the list.
			index = ParseHelpers.FindToken(tokens, index, {"", ",", ":"})

		Loop While index < tokens.Length AndAlso tokens(index) = ","

		Return indices

	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Function ParseAssignment(tokens As String(), ByRef index As Integer, ByRef argKind As ArgumentKind) As List(Of VBArgument)
		Dim lhs As VBArgument, rhs As VBArgument, lhs2 As VBArgument, arguments As List(Of VBArgument)
		' index2 keeps the start of the left side, so it can be parsed again as an Object argument
		' when the assignment turns out to be an object assignment.
		Dim index2 As Integer = index

		' nestLevel -1 makes "=" end the left side instead of being read as a comparison.
		lhs = ParseArgument(tokens, index, argKind, -1)

		If argKind = ArgumentKind.Scalar Then

			Dim lhsSymbol As VBSymbol, lhs2Symbol As VBSymbol, arg As VBArgument, argSymbol As VBSymbol, lhProp As VBPropertyData, arg2 As VBArgument, arg2Symbol As VBSymbol, rhProp As VBPropertyData
			lhsSymbol = lhs.GetRightmostOperand(Nothing).Symbol
			lhsSymbol.EvalTypeSymbol(ProjectItem)
			If lhsSymbol.IsStdPicture(True) Then

				' set kind to object
				argKind = ArgumentKind.Object

			ElseIf lhsSymbol.Name = "Handle" AndAlso Array.IndexOf(tokens, "Handle") < index - 2 Then
				arg = ParseArgument(tokens, index2, ArgumentKind.Object, -1)

				lhsSymbol = arg.GetRightmostOperand(Nothing).Symbol
				If lhsSymbol.IsStdPicture(True) Then
					' set kind to object
					argKind = ArgumentKind.Object
					lhs = arg
				End If

			ElseIf (IsAnyOf(tokens(index), "Nothing", "Me") AndAlso index = tokens.Length - 2) OrElse IsAnyOf(tokens(index), "New", "CreateObject") Then
				' set kind to object
				lhs = ParseArgument(tokens, index2, ArgumentKind.Object, -1)
				argKind = ArgumentKind.Object

			ElseIf lhsSymbol.ParentSymbol IsNot Nothing AndAlso TypeOf lhsSymbol.ParentSymbol.Value Is Type AndAlso
			   IsAnyOf(TryCast(lhsSymbol.ParentSymbol.Value, Type).Name, "VB6Node", "VB6ColumnHeader", "VB6ListItem", "VB6ListSubItem", "VB6ComboItem", "VB6Panel", "VB6Tab", "VB6Button") Then

				' "index * 1" passes a temporary copy to the ByRef parameter. The right side is
				' parsed only to inspect it, and the real cursor doesn't move.
				lhs2 = ParseArgument(tokens, index * 1, argKind, 0)
				lhs2Symbol = lhs2.GetRightmostOperand(Nothing).Symbol

				' if the name of the type of the value is identical to the type of the property, assign the object
				If lhs2Symbol.ParentSymbol IsNot Nothing AndAlso TypeOf lhs2Symbol.ParentSymbol.Value Is Type AndAlso
				   TryCast(lhs2Symbol.ParentSymbol.Value, Type).Name = TryCast(lhsSymbol.ParentSymbol.Value, Type).Name Then

					argKind = ArgumentKind.Object

					lhs = ParseArgument(tokens, index2, argKind, -1)

				End If

			ElseIf lhsSymbol.Kind = SymbolKind.Property AndAlso lhsSymbol.IsDefaultMember(False) AndAlso lhsSymbol.ParametersCount = 0 AndAlso index >= 2 AndAlso Not EqualStrings(lhsSymbol.Name, tokens(index - 2)) Then
				arg = ParseArgument(tokens, index2, ArgumentKind.Object, -1)
				lhs2 = ParseArgument(tokens, index * 1, argKind, 0)
				lhs2Symbol = lhs2.GetRightmostOperand(Nothing).Symbol
				' A scalar right side keeps the default-member assignment. A read-only default
				' property, or a property data set that points to an object, makes the whole
				' object the target instead.
				If lhs2Symbol.IsScalar(True) Then
					' default behaviour ok
				ElseIf lhsSymbol.TestModifiers(SymbolModifiers.ReadOnly) Then
					argKind = ArgumentKind.Object
					lhs = arg
				Else
					argSymbol = arg.GetRightmostOperand(Nothing).Symbol
					If argSymbol IsNot Nothing Then
						lhProp = argSymbol.GetPropertyData()
						If lhProp IsNot Nothing AndAlso Not ParseHelpers.IsScalarVB6Type(lhProp.Symbol.TypeName) AndAlso lhProp.SetSymbol Is Nothing AndAlso lhProp.LetSymbol IsNot Nothing Then
							argKind = ArgumentKind.Object
							lhs = arg
						ElseIf lhProp IsNot Nothing AndAlso lhProp.LetSymbol IsNot Nothing AndAlso Not ParseHelpers.IsScalarVB6Type(lhProp.LetSymbol.LastParameter.TypeName) Then
							argKind = ArgumentKind.Object
							lhs = arg
						ElseIf argSymbol.MustPreserveAssignmentKind() Then
							argKind = ArgumentKind.Object
							lhs = arg
						End If
					End If
				End If

			ElseIf lhsSymbol.Kind = SymbolKind.Property AndAlso lhsSymbol.IsObject() Then

				arg2 = ParseArgument(tokens, index * 1, argKind, 0)
				arg2Symbol = arg2.GetRightmostOperand(Nothing).Symbol
				If arg2Symbol IsNot Nothing AndAlso arg2Symbol.Kind = SymbolKind.Property AndAlso arg2Symbol.IsDefaultMember(False) AndAlso arg2Symbol.ParametersCount = 0 AndAlso tokens.Length > 2 AndAlso Not EqualStrings(arg2Symbol.Name, tokens(tokens.Length - 2)) Then
					' we are assigning the default member of an object
					rhProp = lhsSymbol.GetPropertyData()
					If rhProp IsNot Nothing AndAlso Not ParseHelpers.IsScalarVB6Type(rhProp.Symbol.TypeName) AndAlso rhProp.SetSymbol Is Nothing Then
						argKind = ArgumentKind.Object
						lhs = ParseArgument(tokens, index2, argKind, -1)
					End If
				End If

			End If
		End If

		' The right side is parsed once, with the final kind and the real cursor.
		rhs = ParseArgument(tokens, index, argKind, 0)

		arguments = New List(Of VBArgument)
		arguments.Add(lhs)
		arguments.Add(rhs)

		Dim lhsLast As VBArgument = lhs.GetRightmostOperand(Nothing)
		Dim lastSymbol As VBSymbol = lhsLast.Symbol
		' A whole-variable or whole-array assignment records the current scope on the assigned
		' symbol. An assignment to an array element (operands present) doesn't.
		If Not lastSymbol.IsArray() OrElse lhsLast.Operands.Count = 0 Then lastSymbol.AddReferencedSymbol(ProjectItem.PeekSymbol())

		Return arguments

	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Function ParseOpenStatement(tokens As String(), ByRef index As Integer) As List(Of VBArgument)
		' Always returns six arguments in a fixed order: path, mode, access, lock, file number and
		' record length. Clauses that are absent get defaults, such as "Random" for the mode and
		' -1 for the length.
		Dim arguments As New List(Of VBArgument), eMode As String, eAccess As String, eLock As String, mode As VBSymbol, access As VBSymbol, lock As VBSymbol, label As VBSymbol

		' Open pathname For mode [Access access] [lock] [As [#]filenumber] [Len=buffersize]

		arguments.Add(ParseArgument(tokens, index, ArgumentKind.Scalar, 0))
		' The path argument ended at the sentinel "For" and consumed it. The cursor steps back so
		' the For clause can be read.
		index -= 1

		eMode = "Random"
		If EqualStrings(tokens(index), "For") Then
			eMode = tokens(index + 1) : index += 2
		End If
		arguments.Add(New VBArgument(New VBSymbol(eMode, SymbolKind.Literal, eMode, GetType(String)), ArgumentKind.Scalar))

		eAccess = "Default"
		If EqualStrings(tokens(index), "Access") Then

			eAccess = tokens(index + 1) : index += 2
			' "Access Read Write" is joined to "ReadWrite". "Lock Read Write" is joined the same
			' way to "LockReadWrite".
			If EqualStrings(eAccess, "Read") AndAlso EqualStrings(tokens(index), "Write") Then eAccess &= "Write" : index += 1

		End If
		arguments.Add(New VBArgument(New VBSymbol(eAccess, SymbolKind.Literal, eAccess, GetType(String)), ArgumentKind.Scalar))

		eLock = "Default"
		If EqualStrings(tokens(index), "Shared") Then
			eLock = "Shared"

		ElseIf EqualStrings(tokens(index), "Lock") Then

			eLock = "Lock" & tokens(index + 1) : index += 2
			If EqualStrings(tokens(index), "Write") Then eLock &= "Write" : index += 1

		End If
		arguments.Add(New VBArgument(New VBSymbol(eLock, SymbolKind.Literal, eLock, GetType(String)), ArgumentKind.Scalar))

		If Not EqualStrings(tokens(index), "As") AndAlso VB6SpecialMethods.ConditionalBreak(0) Then Stop
		index += 1

		' The last "Len =" is renamed to the sentinel "step". The file number argument then ends
		' there, and the length clause is recognised by that word.
		For index2 = tokens.Length - 2 To index Step -1
			If EqualStrings(tokens(index2), "Len") AndAlso tokens(index2 + 1) = "=" Then
				tokens(index2) = "step"
				Exit For
			End If
		Next index2

		If EqualStrings(tokens(index), "As") Then index += 1
		arguments.Add(ParseArgument(tokens, index, ArgumentKind.Scalar, 0))
		' For "Open f For Random As #1 Len = 128" the result is [f, "Random", "Default",
		' "Default", 1, 128]. The cursor skips "=" before the length is parsed.
		If EqualStrings(tokens(index - 1), "Step") Then
			index += 1
			arguments.Add(ParseArgument(tokens, index, ArgumentKind.Scalar, 0))
		Else
			arguments.Add(New VBArgument(New VBSymbol("-1", SymbolKind.Literal, -1, GetType(Integer)), ArgumentKind.Scalar))
		End If

		Return arguments

	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	Friend Function ParseArguments(tokens As String(), ByRef index As Integer, argKind As ArgumentKind, Optional nestLevel As Integer = 0) As List(Of VBArgument)
		Dim argument As VBArgument, arguments As New List(Of VBArgument)

		' Parses at least one argument. An empty token list yields a single missing-value
		' placeholder.
		Do
			argument = ParseArgument(tokens, index, argKind, nestLevel)
			arguments.Add(argument)
		Loop While index < tokens.Length

		Return arguments

	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	' VB6 supports access to default properties even if the member name is omitted.
	Friend Function ParseArgument(ByRef tokens As String(), ByRef index As Integer, argKind As ArgumentKind, Optional nestLevel As Integer = 0) As VBArgument

		' the stack of pending operators
		Dim symStack As New Stack(Of VBSymbol)
		' the stack of parsed operands
		Dim callStack As New Stack(Of VBArgument)

		' expectSelector is True where an operand is expected: at the start and after an operator.
		' It decides between unary and binary signs and whether sentinel words end the argument.
		Dim tosSymbol As VBSymbol, endOfArgument As Boolean = False
		Dim expectSelector As Boolean = True
		Dim returnArgument As VBArgument, startIndex As Integer = index, nextOperator As VBSymbol, lastToken As String = Nothing, token As String = ""
		Dim literalMatch As Match, targetSymbol As VBSymbol = Nothing, opArg As VBArgument, tempSymbol As VBSymbol

		' The start§ sentinel stays at the bottom of the operator stack. The argument ends when an
		' end§ or ")" reaches it.
		symStack.Push(VBSymbol.LanguageOperators("start§"))

		Do Until endOfArgument

			lastToken = token ' carry over to assess if unary or binary minus/plus
			token = tokens(index) : index += 1

			' A token continues the argument unless it is the last token, a comma or "To", or a
			' sentinel word where no operand is expected. "=" also ends the argument when
			' nestLevel is negative, which is the left side of an assignment.
			If index < tokens.Length AndAlso (token <> "=" OrElse nestLevel >= 0) AndAlso Not IsAnyOf(token, ",", "To") AndAlso
			   (Not IsAnyOf(token, SentinelTokens) OrElse expectSelector) Then

				' In a ReDim, the "(" after the array name ends the name argument, so ParseIndices
				' can read the bounds itself.
				If argKind = ArgumentKind.ReDim AndAlso ParseHelpers.IsEndOfArrayName(tokens, index - 1) Then
					token = "end§"

				ElseIf expectSelector AndAlso IsAnyOf(token, "+", "-") Then
					token &= "§"

				ElseIf token = "!" Then
					Dim indexer As VBArgument = Nothing
					If Not expectSelector Then
						indexer = callStack.Peek()
					Else
						indexer = ProjectItem.WithStack.Peek().GetRightmostOperand(Nothing)
					End If

					If indexer.Symbol.EvalTypeSymbol(ProjectItem).Kind = SymbolKind.Form OrElse indexer.Symbol.TypeSymbol.FullName = "VB.Form" Then
						token = "."
					End If
				End If

			ElseIf index < 2 OrElse tokens(index - 2) <> "." Then
				' a comma or a sentinel token terminates the argument
				token = "end§"
				' An empty argument, for example between two commas, becomes the missing-value
				' placeholder, so argument positions are kept.
				If callStack.Count = 0 AndAlso symStack.Count = 1 Then callStack.Push(New VBArgument(VBSymbol.MissingValueSymbol, ArgumentKind.Scalar))
			End If

			nextOperator = Nothing
			' After a dot, operator words are looked up as member names instead.
			If lastToken <> "." Then Call VBSymbol.LanguageOperators.TryGetValue(token, nextOperator)

			literalMatch = reLiteral.Match(token)
			If literalMatch.Success Then

				If ParseHelpers.IsFileNumber(token) Then token = token.Substring(1)
				token = OutputCode.UnescapeString(token)
				tempSymbol = New VBSymbol(token, SymbolKind.Literal, Nothing, Nothing)

				' a pending unary plus or minus is merged into the numeric literal
				If IsAnyOf(symStack.Peek().Name, "+§", "-§") AndAlso IsNumeric(token) Then
					Dim opToken As VBSymbol = symStack.Pop()
					token = opToken.Name(0) & token
					tempSymbol = New VBSymbol(token, SymbolKind.Literal, Nothing, Nothing)
				End If

				callStack.Push(New VBArgument(tempSymbol, ArgumentKind.Scalar))

				expectSelector = False

			ElseIf nextOperator Is Nothing AndAlso argKind = ArgumentKind.CompilerDirective Then
				' compiler directives may only use compiler constants and a few functions
				Dim compilerSymb As VBSymbol = Nothing
				' Inside compiler directives, names are resolved only against the compiler
				' constants. Abs, Sgn, Len and LenB are still looked up but flag the expression.
				' An unknown name becomes the literal 0.
				If IsAnyOf(token, "Abs", "Sgn", "Len", "LenB") Then
					compilerSymb = ProjectItem.FindSymbol(token, targetSymbol, False, Nothing, "")
					InvalidCompileTimeExpression = True

				ElseIf Not ProjectItem.CompilerConstants.TryGetValue(token, compilerSymb, False) Then
					compilerSymb = New VBSymbol("0", SymbolKind.Literal, 0, GetType(Integer))
					If token.StartsWith("vb") Then
						InvalidCompileTimeExpression = True
					End If

				ElseIf Not IsNumeric(compilerSymb.Value.ToString) Then
					' A constant whose value isn't numeric is evaluated as a directive expression,
					' and its Value is replaced by the rendered result.
					Dim validCompilerValue As Boolean = False, value5 = VBArgument.EvaluateAndRender(compilerSymb.Value.ToString, ProjectItem, ArgumentKind.CompilerDirective, validCompilerValue)
					If validCompilerValue Then
						InvalidCompileTimeExpression = True
					End If
					compilerSymb.Value = value5
				End If

				opArg = New VBArgument(compilerSymb, ArgumentKind.Scalar)
				MarkAsReferenced(compilerSymb, False)
				callStack.Push(opArg)

				expectSelector = False

			ElseIf nextOperator Is Nothing AndAlso argKind = ArgumentKind.RaiseEvent Then

				' The name after RaiseEvent is looked up in the item's event table. If it isn't
				' found, the Stop statement breaks into the debugger when
				' VB6SpecialMethods.ConditionalBreak(1) returns True.
				tempSymbol = ProjectItem.EventSymbols(token)
				If tempSymbol Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop
				opArg = New VBArgument(tempSymbol, argKind)
				callStack.Push(opArg)

				expectSelector = False

			ElseIf nextOperator Is Nothing Then
				' the token is a variable, property, method, module or type name
				If targetSymbol Is Nothing AndAlso ((IsAnyOf(token, "Date", "String", "String$") AndAlso argKind <> ArgumentKind.Type) OrElse
				   (IsAnyOf(token, "Left", "Left$", "Right", "Right$") AndAlso tokens(index) = "(")) Then

					' these names must be used as VBA methods
					token = "VBA." & token

				ElseIf targetSymbol IsNot Nothing AndAlso IsAnyOf(targetSymbol.Name, "VB", "VB.Global") AndAlso IsAnyOf(token, "App", "Clipboard", "Forms", "Licenses", "Printer", "Printers", "Screen") Then
					targetSymbol = ProjectItem.FindSymbol("VB.Global", Nothing, True, Nothing, "")

				ElseIf IsAnyOf(token, "Date$", "Time$") Then
					token = "VBA." & token.Replace("$", "_Dollar")

				ElseIf IsAnyOf(token, "Print", "Write") AndAlso index < tokens.Length - 2 AndAlso ParseHelpers.IsFileNumber(tokens(index + 1)) Then
					token = token & "_Dash"

				ElseIf IsAnyOf(token, "Size") AndAlso targetSymbol IsNot Nothing AndAlso targetSymbol.NetType Is GetType(VB6UserControl) Then
					token = token & "6"

				ElseIf targetSymbol Is Nothing AndAlso IsAnyOf(token, "Error") AndAlso index < tokens.Length AndAlso tokens(index) = "." Then
					Dim errSymbol As VBSymbol = ProjectItem.FindSymbol(token, targetSymbol, argKind = ArgumentKind.Type, Nothing, "")
					If errSymbol.IsFunction AndAlso errSymbol.NetName = "ErrorToString" Then
						token = "Err"
					End If

				End If

				If ParseHelpers.IsFileNumber(token) Then token = token.Substring(1)
				' usename keeps the token as written before TypeCharToTypeName runs. It is the
				' name given to an implicitly declared variable.
				Dim usename As String = token
				ParseHelpers.TypeCharToTypeName(token, Nothing)
				Dim operandSymbol As VBSymbol = ProjectItem.FindSymbol(token, targetSymbol, argKind = ArgumentKind.Type, ProjectItem.Symbol, tokens(index))

				If operandSymbol Is Nothing Then
					' this can happen for symbols which are exceptions to the type character rule
				ElseIf argKind = ArgumentKind.Scalar AndAlso operandSymbol.Kind <> SymbolKind.Enum AndAlso operandSymbol.IsClass Then
					operandSymbol = Nothing
				ElseIf operandSymbol.TestModifiers(SymbolModifiers.ReturnVariable) AndAlso tokens(index) = "(" AndAlso operandSymbol.IsArray Then
					operandSymbol = operandSymbol.ParentSymbol
				ElseIf operandSymbol.TestModifiers(SymbolModifiers.ReturnVariable) AndAlso tokens(index) = "(" AndAlso operandSymbol.ParentSymbol.IsFunctionOrProperty AndAlso operandSymbol.ParentSymbol.ParametersCount > 0 Then
					operandSymbol = operandSymbol.ParentSymbol
				ElseIf operandSymbol.Kind = SymbolKind.Class AndAlso operandSymbol.TestModifiers(SymbolModifiers.External Or SymbolModifiers.GlobalClass) Then
					operandSymbol = CheckCreateGlobalInstance(operandSymbol)
				End If

				' a member of a control array is looked up in the type of the control
				If operandSymbol Is Nothing AndAlso targetSymbol IsNot Nothing AndAlso targetSymbol.IsControlArray Then
					operandSymbol = ProjectItem.FindSymbol(token, targetSymbol.TypeSymbol, False, Nothing, "")
				End If

				If operandSymbol IsNot Nothing AndAlso StartsWithAnyOf(operandSymbol.NetName, "VB.", "VBA.") Then
					ProjectItem.RequiresVBAlias = True
				End If

				' an unknown member of a form or control is accessed through CVar
				If operandSymbol Is Nothing AndAlso targetSymbol IsNot Nothing AndAlso targetSymbol.TypeSymbol IsNot Nothing AndAlso IsAnyOf(targetSymbol.TypeSymbol.FullName, "VB.Form", "VB.MdiForm", "VB.Control") Then
					Dim defInstType As Type = ExternalObjectsHelpers.DefaultControlType
					If EqualStrings(targetSymbol.TypeSymbol.FullName, "VB.Form") Then defInstType = ExternalObjectsHelpers.DefaultFormType
					If EqualStrings(targetSymbol.TypeSymbol.FullName, "VB.MdiForm") Then defInstType = ExternalObjectsHelpers.DefaultMdiFormType
					If defInstType.GetMember(token).Length = 0 Then
						Dim targetArgument = callStack.Pop()
						If targetArgument.Symbol Is VBSymbol.WithSymbol Then
							targetArgument = ProjectItem.WithStack.Peek()
						End If
						Dim cmSymbol As VBSymbol = ProjectItem.FindSymbol("CVar", Nothing, False, Nothing, "")
						Dim cmArgument As New VBArgument(cmSymbol, ArgumentKind.Object)
						cmArgument.Operands.Add(targetArgument)
						callStack.Push(cmArgument)
					End If
				End If

				' An unqualified method from a module gets its module name pushed as a qualifier
				' with a dot. This happens when the item's .NET base class has an event of the
				' same name, or when the name also resolves to a non-external class outside this
				' item.
				If operandSymbol IsNot Nothing AndAlso targetSymbol Is Nothing AndAlso operandSymbol.IsMethod(True) AndAlso operandSymbol.ParentSymbol IsNot Nothing AndAlso operandSymbol.ParentSymbol.Kind = SymbolKind.Module Then
					Dim targetType As Type = TranslateHelpers.GetNetBaseClass(ProjectItem.Kind)
					If targetType IsNot Nothing AndAlso targetType.GetEvent(operandSymbol.NetName) IsNot Nothing Then
						' add a selector for the module symbol
						callStack.Push(New VBArgument(operandSymbol.ParentSymbol, ArgumentKind.Type))
						symStack.Push(VBSymbol.DotSymbol)
					Else
						Dim tempSymbol2 As VBSymbol = ProjectItem.FindSymbol(operandSymbol.NetName, targetSymbol, True, Nothing, "")
						If tempSymbol2 IsNot Nothing AndAlso tempSymbol2.IsClass AndAlso Not tempSymbol2.IsExternal AndAlso tempSymbol2.ParentSymbol IsNot ProjectItem.Symbol Then
							' add a selector for the module symbol
							callStack.Push(New VBArgument(operandSymbol.ParentSymbol, ArgumentKind.Type))
							symStack.Push(VBSymbol.DotSymbol)
						End If
					End If
				End If

				If operandSymbol IsNot Nothing Then

				ElseIf targetSymbol Is Nothing Then
					' With no qualifier, an unknown name becomes an implicitly declared local of
					' the current scope. It is also registered as a static variable if the
					' procedure is Static.
					If ProjectItem.OptionExplicit AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop
					operandSymbol = New VBSymbol(usename, Nothing, ProjectItem.PeekSymbol(), SymbolKind.LocalVar, SymbolScope.Local, SymbolModifiers.ImplicitlyDeclared, ProjectItem.ImplicitTypes)
					If ProjectItem.PeekSymbol().TestModifiers(SymbolModifiers.Static) Then ProjectItem.RegisterStaticVariable(operandSymbol)
				ElseIf targetSymbol.IsVBControlExtender Then
					' members of an extended control are reached through its Object property
					Dim tokens2 As New List(Of String)
					tokens2.AddRange(tokens)
					' "ext.Foo" on a control extender is rewritten to "ext.Object.Foo". The
					' current operand becomes the Object property, and Foo is read again as its
					' member. tokens is ByRef, so the caller sees the longer list.
					tokens2.Insert(index - 2, ".")
					tokens2.Insert(index - 1, "Object")
					tokens = tokens2.ToArray

					operandSymbol = targetSymbol.TypeSymbol.Symbols("Object")
					operandSymbol.NetType = GetType(Object)

				ElseIf (targetSymbol.TypeSymbol IsNot Nothing AndAlso (targetSymbol.TypeSymbol.NetType Is GetType(Object) OrElse targetSymbol.TypeSymbol.Name = "Object")) OrElse targetSymbol.SupportsLateBinding Then

					' the target can't be resolved at compile time
					operandSymbol = CreateLateBoundSymbol(token)

					' Graphic methods only count at the start of the statement. Print always
					' qualifies; the others need a following "(" and enough tokens. The Out
					' modifier then triggers the token rewrite below.
					If IsAnyOf(token, "Circle", "Line", "PSet", "Print", "Scale") AndAlso startIndex = 0 Then
						If EqualStrings(token, "Print") OrElse index < tokens.Length - 5 AndAlso tokens(index) = "(" Then operandSymbol.SetModifiers(SymbolModifiers.Out)
					End If
				Else

					If VB6SpecialMethods.ConditionalBreak(1) Then Stop

					operandSymbol = CreateLateBoundSymbol(token)

				End If

				' check and reorder parameters for methods with graphic method templates
				If operandSymbol.IsCodeBlock AndAlso operandSymbol.TestModifiers(SymbolModifiers.Out) Then
					tokens = ConvertTokensForGraphicMethod(operandSymbol, targetSymbol, tokens, index)
					argKind = ArgumentKind.Scalar
				End If

				operandSymbol.EvalTypeSymbol(ProjectItem)
				opArg = New VBArgument(operandSymbol, argKind)
				MarkAsReferenced(operandSymbol, False)

				' members of external global classes are reached through a global instance
				If Not operandSymbol.IsInProject(Project) AndAlso operandSymbol.IsMethodOrProperty AndAlso operandSymbol.ParentSymbol IsNot Nothing AndAlso operandSymbol.ParentSymbol.IsGlobalClass Then
					If targetSymbol Is Nothing OrElse targetSymbol.Kind = SymbolKind.PrjReference Then
						Dim myProjItem = operandSymbol.ParentSymbol.GetProjectItem(False)
						If myProjItem Is Nothing OrElse myProjItem.RenderMode <> ClassRenderMode.Module Then
							Dim cmSymbol As VBSymbol = CheckCreateGlobalInstance(operandSymbol.ParentSymbol)
							callStack.Push(New VBArgument(cmSymbol, ArgumentKind.Scalar))
							symStack.Push(VBSymbol.DotSymbol)
							targetSymbol = Nothing
						End If
					End If
				End If

				callStack.Push(opArg)

				expectSelector = False

				' "ctl.Item" on a control array drops the dot and the Item operand, so
				' "Text1.Item(2)" parses like "Text1(2)".
				If EqualStrings(token, "Item") AndAlso targetSymbol IsNot Nothing AndAlso targetSymbol.IsControlArray Then
					symStack.Pop()
					callStack.Pop()
				End If

			ElseIf nextOperator.Kind = SymbolKind.Literal Then
				callStack.Push(New VBArgument(nextOperator, ArgumentKind.Scalar))
				expectSelector = False

			ElseIf nextOperator.Name = "." Then
				' include the dot into the symbol stack
				symStack.Push(nextOperator)
				' A leading dot refers to the innermost With expression. A WithSymbol operand
				' wraps that expression, and members after the dot are resolved against its type.
				If expectSelector Then
					' the dot refers to the object of the enclosing With block
					targetSymbol = ProjectItem.WithStack.Peek().GetRightmostOperand(Nothing).Symbol
					targetSymbol.EvalTypeSymbol(ProjectItem)
					Dim withArg As New VBArgument(VBSymbol.WithSymbol, ProjectItem.WithStack.Peek(), Nothing)
					callStack.Push(withArg)
				Else
					targetSymbol = callStack.Peek().Symbol
					targetSymbol.EvalTypeSymbol(ProjectItem)
					' Non-VBA module names stay as qualifiers. Project, reference, VBA module and
					' enum qualifiers are removed together with the dot just pushed, so
					' "MyEnum.Value" leaves only Value.
					If targetSymbol.Kind = SymbolKind.Module AndAlso Not targetSymbol.FullName.StartsWith("VBA.") Then
						' the module name is kept as a qualifier
					ElseIf targetSymbol.IsKindOf(SymbolKind.Project, SymbolKind.PrjReference, SymbolKind.Module, SymbolKind.Enum) Then
						' project, reference, VBA module and enum qualifiers are dropped
						callStack.Pop()
						symStack.Pop()
					End If
				End If
				expectSelector = False

			ElseIf nextOperator.Name = "!" Then

				Dim object1 As VBArgument = Nothing, member1 As VBSymbol = Nothing
				If Not expectSelector Then
					object1 = callStack.Peek()
					' "obj!key" becomes a call of the object's default member with the key as a
					' string literal. Inside a With block the object is the With expression.
					member1 = object1.Symbol.GetDefaultSymbol(ProjectItem, False)

				Else
					object1 = ProjectItem.WithStack.Peek().GetRightmostOperand(Nothing)
					member1 = object1.Symbol.GetDefaultSymbol(ProjectItem, False)
					If member1 Is Nothing AndAlso object1.Symbol.SupportsLateBinding() Then
						callStack.Push(ProjectItem.WithStack.Peek())
					Else
						callStack.Push(New VBArgument(VBSymbol.WithSymbol, object1, Nothing))
					End If
				End If

				' A late-bound object without a known default member gets a synthetic Object
				' property. Its parameter is created with that property as parent, the same
				' pattern CreateLateBoundSymbol uses.
				If member1 Is Nothing AndAlso object1.Symbol.SupportsLateBinding Then
					member1 = New VBSymbol(token, Nothing, Nothing, SymbolKind.Property, SymbolScope.Public, SymbolModifiers.None, Nothing) With {.TypeName = "Object"}
					Dim param1 As New VBSymbol("dummy§", Nothing, member1, SymbolKind.Parameter, SymbolScope.Local, SymbolModifiers.ParamArray, Nothing) With {.TypeName = "String"}
				End If

				MarkAsReferenced(member1, False)

				If member1 Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop

				' A parameterless default member is followed one more level. That member's own
				' default member takes the key, and both levels are chained with dots.
				If member1.ParametersCount = 0 Then
					callStack.Push(New VBArgument(member1, ArgumentKind.Scalar))
					symStack.Push(VBSymbol.DotSymbol)

					' use the default member of the property
					member1 = member1.GetDefaultSymbol(ProjectItem, True)
					If member1 Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop

				End If

				If member1.ParametersCount <> 1 AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop

				opArg = New VBArgument(member1, ArgumentKind.Scalar)
				' The token after the bang is the key. Square brackets are dropped and the text is
				' quoted, so "rs![Last Name]" passes "Last Name". The cursor skips the key.
				Dim ikey As String = TranslateHelpers.DropSquareBrackets(tokens(index))
				Dim literal As New VBSymbol(TranslateHelpers.EmbedInQuotes(ikey, False), SymbolKind.Literal, Nothing, Nothing)
				opArg.Operands.Add(New VBArgument(literal, ArgumentKind.Scalar))
				callStack.Push(opArg)
				symStack.Push(VBSymbol.DotSymbol)

				index += 1

				expectSelector = False

			ElseIf nextOperator.Name = "(" AndAlso index < tokens.Length AndAlso tokens(index) = ")" Then
				index += 1
				expectSelector = False

			ElseIf nextOperator.Name = "(" And Not expectSelector Then
				' a "(" after an operand starts the parameter list of a method call or array
				Dim targetArg = callStack.Peek()
				Dim callTarget As VBSymbol = targetArg.GetRightmostOperand(Nothing).Symbol
				' A local with the current procedure's name is its return variable. When it is
				' followed by "(", the procedure itself is the call target.
				If targetArg.Symbol Is callTarget AndAlso callTarget.Kind = SymbolKind.LocalVar AndAlso ProjectItem.PeekSymbol().Name = callTarget.Name Then callTarget = ProjectItem.PeekSymbol()

				' A second index list directly after ")" applies to the default member when that
				' member takes one parameter. After a function, property or Variant the lists are
				' kept in one node, with a ")(" marker operand between them.
				If (callTarget.SupportsLateBinding OrElse callTarget.IsArray) AndAlso index >= 2 AndAlso tokens(index - 2) = ")" Then
					Dim tempSymbol1 As VBSymbol = callTarget.GetDefaultSymbol(ProjectItem, True)
					If callTarget.IsVariableOrParameter(True) AndAlso tempSymbol1 IsNot Nothing AndAlso tempSymbol1.ParametersCount = 0 Then
						Dim typeSymbol1 As VBSymbol = tempSymbol1.EvalTypeSymbol(ProjectItem)
						If typeSymbol1 IsNot Nothing Then tempSymbol1 = typeSymbol1.GetDefaultSymbol(ProjectItem, True)
					End If
					If callTarget.IsVariableOrParameter(True) AndAlso tempSymbol1 IsNot Nothing AndAlso tempSymbol1.ParametersCount = 1 Then
						tempSymbol1 = callTarget.GetDefaultSymbol(ProjectItem, False)
						MarkAsReferenced(tempSymbol1, False)
						symStack.Push(VBSymbol.DotSymbol)
						targetArg = New VBArgument(tempSymbol1, ArgumentKind.Scalar)
						callStack.Push(targetArg)
						callTarget = tempSymbol1
					ElseIf callTarget.IsFunctionOrProperty OrElse callTarget.IsVariableOrConstant(False) AndAlso callTarget.IsVariant Then
						' a further index list on the result of a call or a variant
						Dim multiIndexArg As New VBArgument(New VBSymbol(")(", SymbolKind.Literal, Nothing, Nothing), ArgumentKind.Scalar)
						targetArg.Operands.Add(multiIndexArg)
					End If

				ElseIf callTarget.SupportsLateBinding AndAlso Not callTarget.IsArray Then

				ElseIf (callTarget.ParametersCount = 0 AndAlso Not callTarget.IsArray) OrElse targetArg.Operands.Count > 0 Then
					' the parameter list belongs to the default member of the target
					Dim stackItems As VBArgument() = callStack.ToArray()
					Dim defaultMemberSearch As Boolean = Not ((stackItems.Length > 1 AndAlso stackItems(1).Symbol.IsObject()) OrElse callTarget.TestModifiers(SymbolModifiers.WithEvents))
					Dim defSymbol As VBSymbol = callTarget.GetDefaultSymbol(ProjectItem, defaultMemberSearch)
					' When the search finds nothing, finds a parameterless member, or finds a
					' parameterized member that isn't the default property, the plain default
					' symbol is used instead.
					If Not defaultMemberSearch Then
					ElseIf defSymbol Is Nothing OrElse defSymbol.ParametersCount = 0 Then
						defSymbol = callTarget.GetDefaultSymbol(ProjectItem, False)
					ElseIf defSymbol IsNot Nothing AndAlso defSymbol.ParametersCount > 0 AndAlso Not defSymbol.IsDefaultProperty Then
						defSymbol = callTarget.GetDefaultSymbol(ProjectItem, False)
					End If

					If defSymbol Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop

					If defSymbol IsNot Nothing Then
						MarkAsReferenced(defSymbol, False)
						symStack.Push(VBSymbol.DotSymbol)
						targetArg = New VBArgument(defSymbol, ArgumentKind.Scalar)
						callStack.Push(targetArg)
						callTarget = defSymbol

						' A parameterless default member is followed once more to its own default
						' member, which then takes the parameter list.
						If callTarget.ParametersCount = 0 AndAlso Not callTarget.IsArray Then

							' a parameterless default member: use its own default member
							defSymbol = callTarget.GetDefaultSymbol(ProjectItem, True)
							If defSymbol Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop

							symStack.Push(VBSymbol.DotSymbol)
							targetArg = New VBArgument(defSymbol, ArgumentKind.Scalar)
							callStack.Push(targetArg)
							callTarget = defSymbol

						End If

					End If
				End If

				Dim index2 As Integer = 0, actualParam As VBArgument
				Dim callParams As ArgumentType() = Nothing
				' Holds one entry per declared parameter of a method, recording whether the
				' matching actual argument is a variable or an expression.
				If callTarget.IsMethod(True) Then callParams = New ArgumentType(callTarget.ParametersCount - 1) {}

				Do
					Dim effectiveArgKind As ArgumentKind = ArgumentKind.Scalar
					Dim namedCls As VBSymbol = Nothing

					If argKind = ArgumentKind.CompilerDirective Then
						targetArg.Operands.Add(ParseArgument(tokens, index, ArgumentKind.CompilerDirective, nestLevel + 1))
						index2 += 1
					ElseIf index < tokens.Length - 1 AndAlso tokens(index + 1) = ":=" Then
						' named argument
						Dim namedClassName As String = tokens(index)
						namedCls = callTarget.Symbols(namedClassName)
						index += 2
						If namedCls IsNot Nothing AndAlso namedCls.Kind = SymbolKind.Parameter Then
							namedCls.EvalTypeSymbol(ProjectItem)
							If namedCls.IsObject Then
								effectiveArgKind = ArgumentKind.Object
							End If
						Else
							namedCls = New VBSymbol(namedClassName, SymbolKind.Literal, namedClassName, GetType(String))
						End If
						Dim namedArgument As New VBArgument(VBSymbol.NamedArgument, ArgumentKind.Scalar)
						namedArgument.Operands.Add(New VBArgument(namedCls, ArgumentKind.Scalar))
						namedArgument.Operands.Add(ParseArgument(tokens, index, effectiveArgKind, nestLevel + 1))
						targetArg.Operands.Add(namedArgument)
						CheckCanContainObject(namedCls, namedArgument.Operands(1))
						If callTarget.IsMethod(True) AndAlso Not callTarget.IsExternal Then
							For paramPos = 0 To targetArg.Symbol.ParametersCount - 1
								If callTarget.Symbols(paramPos) Is namedCls Then
									callParams(paramPos) = IIF(namedArgument.Operands(1).Symbol.IsVariableComponentOrParameter(False), ArgumentType.Variable, ArgumentType.Expression)
									Exit For
								End If
							Next paramPos
						End If
					Else

						' Positional arguments take their kind from the parameter at the same
						' position. Arguments past the declared count use the last parameter's
						' kind.
						If callTarget IsNot Nothing AndAlso callTarget.ParametersCount > 0 Then
							' use the kind of the parameter at the current position
							If index2 >= callTarget.ParametersCount Then
								If callTarget.LastParameter.IsObject() Then effectiveArgKind = ArgumentKind.Object
							Else
								namedCls = callTarget.Parameters(index2)
								namedCls.EvalTypeSymbol(ProjectItem)
								If namedCls.IsObject AndAlso Not namedCls.IsScalar(True) Then
									effectiveArgKind = ArgumentKind.Object
								End If
							End If
						End If

						actualParam = ParseArgument(tokens, index, effectiveArgKind, nestLevel + 1)
						targetArg.Operands.Add(actualParam)
						CheckCanContainObject(namedCls, actualParam)

						' Rank information above 1 is copied between the parameter and an array
						' argument, in whichever direction is still unknown.
						If namedCls IsNot Nothing AndAlso namedCls.IsArray AndAlso actualParam.SymbolIsArray Then
							If namedCls.ArrayRank = 0 AndAlso actualParam.Symbol.GetArrayRankPragma(-1) > 1 Then
								namedCls.SetArrayRank(actualParam.Symbol.GetArrayRankPragma(-1))
							ElseIf actualParam.Symbol.ArrayRank = 0 AndAlso namedCls.GetArrayRankPragma(-1) > 1 Then
								actualParam.Symbol.SetArrayRank(namedCls.GetArrayRankPragma(-1))
							End If
						End If

						If targetArg.Symbol.IsMethod(True) AndAlso Not targetArg.Symbol.IsExternal Then
							Dim paramIndex As Integer = targetArg.Operands.Count - 1
							' ParamArray positions and positions past the declared count aren't
							' recorded. Unfilled entries keep the default value of ArgumentType.
							If paramIndex < targetArg.Symbol.ParametersCount AndAlso Not targetArg.Symbol.Parameters(paramIndex).TestModifiers(SymbolModifiers.ParamArray) Then
								callParams(paramIndex) = IIF(actualParam.Symbol.IsVariableComponentOrParameter(False), ArgumentType.Variable, ArgumentType.Expression)
							End If
						End If
						index2 += 1
					End If

				Loop While tokens(index - 1) <> ")"

				If callTarget.IsMethod(True) Then
					' register the invocation
					Dim callsList As List(Of ArgumentType()) = Nothing
					' Solution.MethodOverloads collects, for each method, the distinct
					' variable/expression patterns of its calls across the solution. For example,
					' Foo(x, 1) and Foo(y, 2) give the same pattern and are stored once.
					If Not Solution.MethodOverloads.TryGetValue(callTarget, callsList) Then
						callsList = New List(Of ArgumentType())
						Solution.MethodOverloads.Add(callTarget, callsList)
					End If

					' add the call parameters only if no equal call was registered
					Dim foundMatch As Boolean = False, matchFound As Boolean
					For Each list In callsList
						matchFound = True
						For i = 0 To callParams.Length - 1
							If list(i) <> callParams(i) Then
								matchFound = False
								Exit For
							End If
						Next i
						If matchFound Then foundMatch = True : Exit For
					Next list

					If Not foundMatch Then callsList.Add(callParams)

				End If

				If callTarget IsNot Nothing Then
					Dim pragma As VB6TranslateAttribute = TryCast(callTarget.Value, VB6TranslateAttribute)
					' ArgumentOrder lists source positions. With "2,0" and operands [a, b, c],
					' operands c and a are appended and the first three removed, giving [c, a].
					' Positions past the operand count are skipped.
					If pragma IsNot Nothing AndAlso pragma.ArgumentOrder.Length > 0 Then
						Dim paramCount As Integer = targetArg.Operands.Count
						For Each indexToken In pragma.ArgumentOrder.Split(","c)
							If CInt(indexToken) < paramCount Then
								targetArg.Operands.Add(targetArg.Operands(CInt(indexToken)))
							End If
						Next
						targetArg.Operands.RemoveRange(0, paramCount)
						' drop trailing missing arguments
						For i = targetArg.Operands.Count - 1 To 0 Step -1
							If targetArg.Operands(i).Symbol IsNot VBSymbol.MissingValueSymbol Then Exit For
							targetArg.Operands.RemoveAt(i)
						Next i
					End If

					' pick the matching overload of a Declare
					If targetArg.Symbol.IsDeclare Then
						Dim modRef As VBProjectItem = targetArg.Symbol.ParentSymbol.GetProjectItem(False)
						If modRef Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop
						Dim newMethod As VBSymbol = modRef.CheckDeclareOverload(targetArg.Symbol, targetArg.Operands)
						If newMethod IsNot Nothing Then targetArg.Symbol = newMethod
					End If

					' infer the rank of an array from the number of indices
					If callTarget.IsArray AndAlso callTarget.IsVariableOrParameter(False) AndAlso callTarget.GetArrayRankPragma(-1) = 0 AndAlso targetArg.Operands.Count > 1 Then
						Dim rank = 0
						For i = 0 To targetArg.Operands.Count - 1
							If targetArg.Operands(i).Symbol.Name = ")(" Then Exit For
							rank += 1
						Next i
						If rank > 1 Then callTarget.SetArrayRank(rank)
					End If

				End If

				expectSelector = False

			Else

				' After an operator, the next name isn't qualified by the previous member.
				targetSymbol = Nothing

				' Before a binary operator, an object on the operand stack is replaced by its
				' parameterless default member. This doesn't happen for object arguments, after
				' TypeOf, Is, AddressOf or New, or before Is. For a collection indexed through
				' Item, the default member of the item's type is used.
				If callStack.Count > 0 AndAlso nextOperator.Kind = SymbolKind.BinaryOperator AndAlso Not argKind = ArgumentKind.Object AndAlso Not IsAnyOf(GetTosOperator(symStack).Name, "typeof", "is", "addressof", "new") AndAlso Not IsAnyOf(nextOperator.Name, "is") Then

					' an object operand of a binary operator is replaced by its default member
					Dim memberSymbol As VBSymbol
					Dim targetElement As VBArgument = callStack.Peek().GetRightmostOperand(Nothing)
					memberSymbol = targetElement.GetDefaultSymbol(ProjectItem, False)

					If memberSymbol Is Nothing Then
					ElseIf memberSymbol.Name = "Item" AndAlso targetElement.Operands.Count > 0 AndAlso targetElement.Symbol.IsCollection AndAlso memberSymbol.EvalTypeSymbol(ProjectItem) IsNot Nothing Then
						memberSymbol = memberSymbol.TypeSymbol.GetDefaultSymbol(ProjectItem, False)
					End If

					If memberSymbol Is Nothing Then

					ElseIf memberSymbol.Parameters.Count = 0 Then
						callStack.Push(New VBArgument(memberSymbol, ArgumentKind.Scalar))
						symStack.Push(VBSymbol.DotSymbol)
						MarkAsReferenced(memberSymbol, False)
					End If
				End If

				' Unary operators are only pushed. For others, operators on the stack are reduced
				' while the incoming one doesn't bind tighter, so equal precedence groups from the
				' left: "a - b - c" becomes (a - b) - c.
				Do While nextOperator.Kind <> SymbolKind.UnaryOperator
					Dim rhsOperator As VBSymbol = symStack.Peek
					If rhsOperator.Name = "(" AndAlso nextOperator.Name = ")" Then

						' close the pending parenthesis
						callStack.Push(New VBArgument(symStack.Pop, callStack.Pop, Nothing))
						nextOperator = Nothing
						expectSelector = False
						Exit Do
					ElseIf rhsOperator.Name = "start§" AndAlso IsAnyOf(nextOperator.Name, "end§", ")") Then
						' end of the current argument
						symStack.Pop()
						endOfArgument = True
						Exit Do
					ElseIf rhsOperator.Name = "typeof" AndAlso nextOperator.Name = "is" Then
						nextOperator = Nothing
						callStack.Push(ParseTypeArgument(tokens, index))
						expectSelector = False
						Exit Do
					ElseIf CInt(nextOperator.Value) > CInt(rhsOperator.Value) Then
						Exit Do
					End If

					' reduce the operator on top of the stack
					tosSymbol = symStack.Pop()
					If tosSymbol.Kind = SymbolKind.UnaryOperator Then
						Dim operandArg As VBArgument = callStack.Pop()
						' Unary operands get their default member, except under AddressOf and New.
						' AddressOf flags its target with HasCallbackParameters.
						If Not IsAnyOf(tosSymbol.Name, "addressof", "new") Then
							AppendDefaultMemberIfObject(operandArg, ArgumentKind.Scalar)
						ElseIf tosSymbol.Name = "addressof" Then
							operandArg.Symbol.SetModifiers(SymbolModifiers.HasCallbackParameters)
						End If
						returnArgument = New VBArgument(tosSymbol, ArgumentKind.Scalar)
						returnArgument.Operands.Add(operandArg)
						callStack.Push(returnArgument)
					Else

						Dim rightArg As VBArgument = callStack.Pop()
						Dim leftArg As VBArgument = callStack.Pop()
						If Not IsAnyOf(tosSymbol.Name, "typeof", "is", ".") Then
							AppendDefaultMemberIfObject(leftArg, ArgumentKind.Scalar)
							AppendDefaultMemberIfObject(rightArg, ArgumentKind.Scalar)
						End If
						' the addition of two strings becomes a concatenation
						If tosSymbol.Name = "+" Then
							Dim typeSymbol1 As VBSymbol = leftArg.GetRightmostOperand(Nothing).GetTypeSymbol(ProjectItem)
							Dim typeSymbol2 As VBSymbol = rightArg.GetRightmostOperand(Nothing).GetTypeSymbol(ProjectItem)
							If typeSymbol1 IsNot Nothing AndAlso typeSymbol2 IsNot Nothing AndAlso typeSymbol1.Name = "String" AndAlso typeSymbol2.Name = "String" Then
								tosSymbol = VBSymbol.LanguageOperators("&")
							End If
						End If
						callStack.Push(New VBArgument(tosSymbol, leftArg, rightArg))
					End If

				Loop

				' if the token just read is an operator push it on the stack
				If nextOperator IsNot Nothing AndAlso Not endOfArgument Then
					symStack.Push(nextOperator)
					expectSelector = True
					' New reads its type name at once and pushes it as the operand.
					If IsAnyOf(nextOperator.Name, "new") Then
						callStack.Push(ParseTypeArgument(tokens, index))
						expectSelector = False
					End If
				End If

			End If

		Loop

		' A complete argument leaves exactly one operand. Otherwise the Stop statement breaks into
		' the debugger when VB6SpecialMethods.ConditionalBreak(1) returns True.
		If callStack.Count <> 1 AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Stop
		returnArgument = callStack.Pop()

		' remove the trailing missing arguments
		For i = returnArgument.Operands.Count - 1 To 0 Step -1
			Dim symb = returnArgument.Operands(i).Symbol
			If symb IsNot VBSymbol.MissingValueSymbol Then Exit For
			returnArgument.Operands.RemoveAt(i)
		Next i

		Return returnArgument

	End Function

	' returns the topmost operator on the stack that isn't a dot
	Private Function GetTosOperator(opStack As Stack(Of VBSymbol)) As VBSymbol
		Dim syms As VBSymbol()

		' Stack.CopyTo copies in pop order, so the scan starts at the top. If every entry is a
		' dot, the top dot is returned.
		syms = New VBSymbol(opStack.Count - 1) {}
		opStack.CopyTo(syms, 0)
		For i = 0 To syms.Length - 1
			If syms(i).Name <> "." Then
				Return syms(i)
			End If
		Next i

		Return opStack.Peek()

	End Function

	Private Function CreateLateBoundSymbol(token As String) As VBSymbol
		' a property of type Object that accepts any number of arguments
		Dim member As New VBSymbol(token, Nothing, Nothing, SymbolKind.Property, SymbolScope.Public, SymbolModifiers.None, Nothing) With {.NetType = GetType(Object)}
		' The parameter is created with the member as parent. The property is returned; the
		' parameter variable isn't used again.
		Dim param As New VBSymbol("lateboundparams§", Nothing, member, SymbolKind.Parameter, SymbolScope.Local, SymbolModifiers.ParamArray, Nothing) With {.TypeName = "Object"}
		Return member
	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	' marks a variant variable passed to a ByRef Variant or Object parameter
	Private Sub CheckCanContainObject(paramSymb As VBSymbol, newArg As VBArgument)
		Dim typeName As VBSymbol

		' Exits when the parameter is unknown, ByVal or an array. Otherwise a non-array Variant
		' argument passed to a Variant or Object parameter gets HasCallbackParameters.
		If paramSymb Is Nothing OrElse paramSymb.TestModifiers(SymbolModifiers.ByVal) OrElse paramSymb.IsArray Then Exit Sub
		If IsAnyOf(paramSymb.EvalAssumedTypeSymbol(ProjectItem).Name, "Variant", "Object") Then
			typeName = newArg.GetRightmostOperand(Nothing).Symbol
			If Not typeName.IsArray AndAlso typeName.IsVariant Then
				typeName.SetModifiers(SymbolModifiers.HasCallbackParameters)
			End If
		End If

	End Sub

	Private Sub AppendDefaultMemberIfObject(ByRef arg As VBArgument, Optional argKind As ArgumentKind = ArgumentKind.Scalar)
		Dim targetArgument As VBArgument, defSymbol As VBSymbol, rhsElement As VBArgument
		' Does nothing for object arguments or when there is no default member. Otherwise the
		' caller's argument is replaced by a dot node of the original argument and its default
		' member.
		If argKind = ArgumentKind.Object Then Exit Sub
		rhsElement = arg.GetRightmostOperand(Nothing)
		defSymbol = rhsElement.GetDefaultSymbol(ProjectItem, False)
		If defSymbol Is Nothing Then Exit Sub
		targetArgument = New VBArgument(defSymbol, ArgumentKind.Scalar)
		arg = New VBArgument(VBSymbol.DotSymbol, arg, targetArgument)
		MarkAsReferenced(defSymbol, False)
	End Sub

	' ----------------------------------------------------------------------------------------------------------------------------------
	' returns the variable that holds the global instance of a class, creating it if necessary
	Private Function CheckCreateGlobalInstance(symbol As VBSymbol) As VBSymbol
		Dim cmDeclaration As String, prefix As String, globalClassName As String, prjSymbol As VBSymbol, classSymbol As VBSymbol
		Dim classModule As VBSymbol = symbol.ParentSymbol

		' The key joins the module name and the class's .NET name. For "Lib.Cls" the variable is
		' "Lib_Cls_DefInstance", a Friend class variable typed by the class. It is stored in the
		' project's GlobalClasses, so every item of the project shares it.
		cmDeclaration = OutputCode.FormatCode("§0.§1", classModule.Name, symbol.GetNetName(Nothing))
		classSymbol = Nothing

		If Not Project.GlobalClasses.TryGetValue(cmDeclaration, classSymbol) Then
			' create it in the project and register it
			prefix = cmDeclaration.Replace("."c, "_"c) & "_DefInstance"
			classSymbol = New VBSymbol(prefix, Nothing, ProjectItem.Symbol, SymbolKind.ClassVar, SymbolScope.Friend, SymbolModifiers.None, Nothing) With {.TypeName = cmDeclaration, .TypeSymbol = symbol}
			Project.GlobalClasses.Add(cmDeclaration, classSymbol)
		End If

		Return classSymbol

	End Function

	Friend Function MarkAsReferenced(symbol As VBSymbol, Optional isTypeSymbol As Boolean = False) As VBSymbol
		' Nothing, "Me", or the absence of a current scope leave everything unchanged. Otherwise
		' the scope and the symbol are linked in both directions.
		If symbol IsNot Nothing AndAlso symbol.Name <> "Me" Then
			Dim currentSymbol As VBSymbol = ProjectItem.PeekSymbol()
			If currentSymbol Is Nothing Then Return symbol

			symbol.AddReferencingSymbol(currentSymbol)
			currentSymbol.AddReferencedSymbol(symbol)

			' The symbol's type is also marked, with isTypeSymbol set so the recursion stops at
			' one level. An enum item also marks its enum. The symbol is returned so calls can be
			' chained.
			If Not isTypeSymbol AndAlso symbol.TypeSymbol IsNot Nothing Then
				MarkAsReferenced(symbol.TypeSymbol, True)
				If symbol.Kind = SymbolKind.EnumItem AndAlso symbol.ParentSymbol IsNot Nothing Then
					MarkAsReferenced(symbol.ParentSymbol, True)
				End If
			End If
		End If

		Return symbol

	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	Private Function ParseTypeArgument(tokens As String(), ByRef index As Integer) As VBArgument
		Dim typeName As String, typeSymbol As VBSymbol

		' ParseTypeName moves the cursor past the type name. A type that isn't found yields an
		' argument with a Nothing symbol, which MarkAsReferenced ignores.
		typeName = ParseHelpers.ParseTypeName(tokens, index)
		typeSymbol = ProjectItem.FindTypeSymbol(typeName, Nothing)
		MarkAsReferenced(typeSymbol, False)
		Return New VBArgument(typeSymbol, ArgumentKind.Scalar)

	End Function

	Private Function ConvertTokensForGraphicMethod(ByRef symbol As VBSymbol, context As VBSymbol, tokens As String(), index As Integer) As String()
		Dim tok As String, parenthCnt As Integer, newTokens As String(), methName As String = symbol.Name.ToLower, backSlashCnt As Integer, index2 As Integer, options As New List(Of String), optionString As String = ""
		Dim printOut As Boolean, printDashOut As Boolean, isOption As Boolean, newTokensList As List(Of String)

		' Print and Write use their own conversion. Elsewhere printOut marks Line and printDashOut
		' marks Scale.
		If StartsWithAnyOf(methName, "print", "write") Then
			Return ConvertTokensForPrintMethod(symbol, context, tokens, index)
		End If

		printOut = methName = "line"
		printDashOut = methName = "scale"
		isOption = True
		backSlashCnt = 0
		newTokensList = New List(Of String)
		index2 = 0

		If tokens(index) = "(" Then
			index += 1
		End If

		For i = index To tokens.Length - 1

			tok = tokens(i)

			' Top-level parentheses around coordinate pairs are removed while options can still
			' follow. Circle and PSet stop the option part at the first ")"; Line and Scale stop
			' it after two pairs.
			If tok = "(" Then

				If index2 = 0 AndAlso isOption Then
					tok = "" : backSlashCnt += 1
				End If
				index2 += 1
			ElseIf tok = ")" Then
				index2 -= 1
				If index2 = 0 AndAlso isOption Then
					tok = ""
					If Not (printOut OrElse printDashOut) OrElse backSlashCnt >= 2 Then isOption = False
				End If
			ElseIf tok = "-" AndAlso index2 = 0 AndAlso isOption Then
				tok = IIF(backSlashCnt > 0, ",", "")
			ElseIf EqualStrings(tok, "Step") AndAlso index2 = 0 AndAlso isOption Then
				optionString &= " Or GraphicsOptions.Step" & IIF(backSlashCnt = 1, "2", "") : tok = ""
			ElseIf printOut Then
				' For Line, a trailing B or BF adds the Box or BoxFilled option. The token before
				' it, and a comma before that, are removed from the list.
				If IsAnyOf(tok, "B", "BF") AndAlso i >= tokens.Length - 3 Then
					optionString &= " Or GraphicsOptions.Box" & IIF(EqualStrings(tok, "BF"), "Filled", "") : tok = ""
					newTokensList.RemoveAt(newTokensList.Count - 1)
					If newTokensList(newTokensList.Count - 1) = "," Then newTokensList.RemoveAt(newTokensList.Count - 1)
				End If
			End If

			' Removed tokens are skipped, but the final token is always kept so the list still
			' ends with its terminator.
			If tok.Length > 0 OrElse i = tokens.Length - 1 Then
				newTokensList.Add(tok)
			End If

		Next

		For i = 0 To index - 1
			newTokensList.Insert(i, tokens(i))
		Next i

		' Scale gets no options. Otherwise the options and a comma are inserted at the cursor.
		' "Line Step(1,2)-(3,4)" becomes Line GraphicsOptions.Step , 1 , 2 , 3 , 4; the leading "
		' Or " is cut off and each word becomes its own token.
		If Not printDashOut Then
			If optionString.Length = 0 Then
				optionString = "GraphicsOptions.None"
			Else
				optionString = optionString.Substring(4)
			End If

			' add the options as separate tokens
			index2 = index
			For Each option2 In optionString.Split(" "c)
				newTokensList.Insert(index2, option2)
				index2 += 1
			Next option2

			newTokensList.Insert(index2, ",")

		End If

		Return newTokensList.ToArray

	End Function

	' converts the arguments of a Print or Write method into a regular argument list
	Private Function ConvertTokensForPrintMethod(ByRef symbol As VBSymbol, context As VBSymbol, tokens As String(), index As Integer) As String()
		Dim tok As String, cursorOutOfLine As Boolean, parenthCount As Integer, hasFieldBrkType As Boolean, needsSpc As Boolean, isPrintDash As Boolean, isWriteDash As Boolean
		Dim newTokensList As New List(Of String)

		For i = 0 To index - 1
			newTokensList.Add(tokens(i))
		Next i
		' The items are wrapped in "Name(...)". Any "(" directly after the method name is skipped.
		newTokensList.Add("(")

		If tokens(index) = "(" Then
			index += 1
		ElseIf tokens(index) <> "" AndAlso VB6SpecialMethods.ConditionalBreak(0) Then
			Stop
		End If
		parenthCount = 0
		hasFieldBrkType = False
		tok = ""
		cursorOutOfLine = False
		needsSpc = False

		isPrintDash = IsAnyOf(symbol.Name, "Print_Dash")
		isWriteDash = IsAnyOf(symbol.Name, "Write_Dash")

		Do While index < tokens.Length

			tok = tokens(index)

			If tok = "" Then
				Exit Do
			ElseIf tok = "(" Then
				parenthCount += 1
			ElseIf tok = ")" Then
				If parenthCount = 0 Then
					Exit Do
				Else
					parenthCount -= 1
				End If
			ElseIf parenthCount <= 0 Then
				' ";" keeps the cursor on the line and adds no token. Unless Tab or Spc came
				' before it, the next item of a Print_Dash is preceded by ", SPC(0) ,".
				If tok = ";" Then
					cursorOutOfLine = True : If Not hasFieldBrkType Then needsSpc = True
					hasFieldBrkType = False

					tok = ""

				ElseIf tok = "," Then
					If Not hasFieldBrkType AndAlso Not isWriteDash Then
						newTokensList.Add(",") : newTokensList.Add("Tab")
					ElseIf isPrintDash AndAlso index >= 1 Then
						If IsAnyOf(tokens(index - 1), "Tab", "Spc") Then
							newTokensList.Add(",") : newTokensList.Add("Tab")
						End If
					End If

					hasFieldBrkType = False : cursorOutOfLine = True
					tok = ""

				ElseIf IsAnyOf(tok, "Tab", "Spc") Then
					hasFieldBrkType = True : needsSpc = False
				ElseIf tok.StartsWith("#") Then
					hasFieldBrkType = True
				End If
			End If

			If tok.Length > 0 Then
				' Each emitted item after the first is separated by a comma. "Print #1, a; b"
				' becomes Print_Dash( #1 , a , SPC(0) , b ).
				If needsSpc AndAlso isPrintDash Then
					newTokensList.Add(",") : newTokensList.Add("SPC(0)") : newTokensList.Add(",")
				ElseIf cursorOutOfLine Then
					newTokensList.Add(",")
				End If

				newTokensList.Add(tok) : cursorOutOfLine = False : needsSpc = False
			End If

			index += 1

		Loop

		' Output that doesn't end in ";", "," or a Tab, Spc or file-number item ends the line. The
		' symbol is then switched to the "Line" variant found in the context, or renamed by
		' appending "Line". symbol is ByRef, so the caller uses the new symbol.
		If Not hasFieldBrkType AndAlso Not cursorOutOfLine Then
			' the output ends the line
			Dim symbol2 = ProjectItem.FindSymbol(symbol.Name & "Line", context, False, Nothing, "")
			If symbol2 IsNot Nothing Then
				symbol = symbol2
			Else
				symbol.Name &= "Line"
			End If
		End If

		newTokensList.Add(")")
		newTokensList.Add("")

		Return newTokensList.ToArray()

	End Function

	' ----------------------------------------------------------------------------------------------------------------------------------
	' a procedure that raises errors 383, 387 or 394 marks a runtime-only property
	Private Sub CheckErrRaise(text As String)
		' Matches Err.Raise with 383, 387 or 394, with or without Call and parentheses. The
		' current scope's name is added only when there is a scope to peek.
		If Regex.IsMatch(text, "(Call\s+)?\bErr\.Raise[(]?\s*(383|387|394)\b", RegexOptions.IgnoreCase) AndAlso ProjectItem.CanPeekSymbol Then
			ProjectItem.RuntimeOnlyProperties.Add(ProjectItem.PeekSymbol.Name)
		End If
	End Sub

	Private Sub ProcessPragma(code As String, context As VBSymbol)
		Dim pragma As VBPragma = ProjectItem.ParsePragma(code, context, False), routine As VBComponent, intname As String, symbol As VBSymbol, processNow As Boolean, baseName As String
		If pragma Is Nothing Then Exit Sub
		If Not pragma.IsValid Then Exit Sub
		Select Case pragma.Name
			Case "adddisposabletype" : Project.ProcessPragma(pragma, False, ProjectItem)
			Case "bringtofront"
				routine = ProjectItem.Component.GetChildComponent(pragma.Scope, True)
				If routine IsNot Nothing Then ProjectItem.ForemostComponents.Add(routine)
			Case "sendtoback"
				routine = ProjectItem.Component.GetChildComponent(pragma.Scope, True)
				If routine IsNot Nothing Then ProjectItem.BackgroundComponents.Add(routine)
			Case "insertstatement"
				intname = TranslateHelpers.Unquote(pragma.Text)
				' The unquoted text is appended to BeforeCode only when it is code that belongs
				' before the class header.
				If TranslateHelpers.IsBeforeClassHeaderCode(intname) Then ProjectItem.BeforeCode &= intname & vbNewLine
			Case "arraybounds"
				If pragma.Scope <> "" AndAlso pragma.Scope <> "project:" Then
					symbol = ProjectItem.FindSymbol(pragma.Scope, ProjectItem.PeekSymbol, False, Nothing, "")
					If symbol IsNot Nothing AndAlso symbol.IsArray Then symbol.ProcessArrayBoundsPragma()
				End If
			Case "addimports"
				processNow = CBool(pragma.Arguments(1))
				If pragma.Scope = "project:" OrElse Not processNow Then
					' the imports are added at the project level
					Project.ProcessPragma(pragma, False, Nothing)
				Else
					baseName = pragma.Arguments(0)
					If Not ProjectItem.ImportedNamespaces.ContainsKey(baseName) Then ProjectItem.ImportedNamespaces.Add(baseName, processNow)
				End If

		End Select

	End Sub


End Class
