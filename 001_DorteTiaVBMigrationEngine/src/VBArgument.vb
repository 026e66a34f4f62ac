' Represents one node of a parsed VB6 expression tree and answers questions about it: its inferred
' type name in VB.NET or C# form, its type symbol, its compile-time constant value, and which
' symbols it contains. Each node holds a symbol plus child operands. Unary operators have one
' operand and binary operators have left and right. A member chain is nested to the right: a "."
' node keeps the first step in Operands(0) and the rest of the chain in Operands(1). The shared
' Parse, Evaluate and ConvertConstantExpression functions first tokenize text and build a tree
' with ExpressionParser, then run the instance methods on its root, which recurse through the
' operands.
Imports DorteTia.VB6Library
Imports System.Collections.Generic
Imports DorteTia.VBLibrary.TranslateHelpers
Imports DorteTia.VBLibrary
Imports System.Text.RegularExpressions


''' ----------------------------------------------------------------------------------------------------
''' <summary>Argument in a VBExpression</summary>
''' <remarks></remarks>
''' ----------------------------------------------------------------------------------------------------
Public Class VBArgument

    ''' <summary>
    ''' Operator nodes carry an operator symbol whose Name is the operator text (for example "+",
    ''' ".", "-§" or "not"), while leaf nodes carry the variable, constant, literal or member symbol
    ''' itself; most methods branch on this symbol's Kind and Name.
    ''' </summary>
    Public Symbol As VBSymbol  ' Possible cast to a TypeSymbol required
    ''' <summary>
    ''' Set by the constructors and defaults to Scalar; the tree-walking methods here read the kind
    ''' passed to them as a parameter rather than this field.
    ''' </summary>
    Public Kind As ArgumentKind
    ''' <summary>
    ''' Child nodes in source order; the operator methods index Operands(0) and Operands(1)
    ''' directly, so a binary node must hold both and a unary node at least one.
    ''' </summary>
    Public Operands As New List(Of VBArgument)
    ''' <summary>
    ''' Infers the node's result type as a C# type name ("int", "bool", "double", "string"),
    ''' following the same rules as GetTypeName but converting through TranslateHelpersCS; here the
    ''' member chain "." is tested by name before the binary operator branch, and an unresolved
    ''' chain falls through to the dot symbol's own TypeName.
    ''' </summary>
    Public Function GetTypeNameCS(ByVal prjItem As VBProjectItem, _
                                  ByVal pendingSymbols As Stack(Of VBSymbol)) As String

        With Me.Symbol

            Dim symbName As String = .Name
            Dim symbType As SymbolKind = .Kind
            Dim symbValue As Object = .Value

            ' The three VB6 special values are typed as object, whatever kind of symbol carries
            ' them.
            If IsAnyOf(symbName, "Nothing", "Empty", "Null") Then Return "object"

            ' A class reference yields its full dotted name if it has one, otherwise its .NET
            ' name.
            If .IsClass() Then
                Dim className As String = .FullName
                If className.Contains(".") Then Return className
                Return .NetName
            End If

            ' A literal's type comes from its runtime value, so the literal 3.5 yields the C# name
            ' of the VB6 type that GetConstantTypeName reports for a Double.
            If symbType = SymbolKind.Literal Then
                Dim value As Object = .GetLiteralValue()

                Return TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(ParseHelpers.GetConstantTypeName(value, True))

            Else

                ' A symbol whose stored value text is one of the special values is also typed as
                ' object.
                If symbValue IsNot Nothing Then
                    If IsAnyOf(symbValue.ToString, "Nothing", "Empty", "Null") Then Return "object"
                End If

                ' Constants keep their defining expression as text in Value, so it is parsed and
                ' folded again here and the type is taken from the folded result instead of from a
                ' declared type.
                If symbType = SymbolKind.Const OrElse symbType = SymbolKind.CompilerConst Then

                    Dim value As Object = Evaluate(symbValue.ToString, prjItem, ArgumentKind.Scalar, Nothing)

                    Return TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(ParseHelpers.GetConstantTypeName(value, True))

                ElseIf symbType = SymbolKind.Enum OrElse symbType = SymbolKind.EnumItem Then
                    ' Enum type
                    Return "int"

                ElseIf symbType = SymbolKind.UnaryOperator Then
                    ' Uses the rightmost operand so that a member chain such as a.b takes the type
                    ' of b, not of the whole chain.
                    Dim opType As String = Operands(0).GetRightmostOperand().GetTypeNameCS(prjItem, pendingSymbols)
                    Select Case Me.Symbol.Name
                        Case "+§", "-§" ' Unary signs
                            ' Type of the operand
                            Return opType

                        Case "not"
                            ' Not keeps short and bool operands as they are; every other operand
                            ' type widens to int.
                            Return Functions.IIF(IsAnyOf(opType, "short", "bool"), opType, "int")

                        Case "("
                            ' Type of the operand
                            Return opType

                        Case "addressof"
                            Return "int"

                        Case "new"
                            ' type of the operand
                            Return opType

                    End Select
                ' The left side's type is taken in VB form so that FindTypeSymbol receives the
                ' same kind of name as in GetTypeName's own "." branch.
                ElseIf .Name = "." Then

                    ' The operands are step symbols until the last. The last is the possible member
                    ' Evaluate type name of last symbol
                    Dim t1 As String = Operands(0).GetRightmostOperand().GetTypeName(prjItem, pendingSymbols)
                    Dim t2 As String = Operands(1).GetRightmostOperand().GetTypeName(prjItem, pendingSymbols)

                    ' Start with operand symbol
                    Dim ctlSymbol As VBSymbol = prjItem.FindTypeSymbol(t1)
                    ' The walk starts on the right side of the outermost dot; ctlSymbol is the
                    ' type the next step must be a member of.
                    Dim verifyArg As VBArgument = Operands(1)

                    ' We have the first symbol
                    While ctlSymbol IsNot Nothing AndAlso verifyArg.Symbol.Name = "."

                        ' Each pass resolves one step as a member of the current type and moves to
                        ' that member's type; for a.b.c, b is looked up in a's type, then c is
                        ' resolved in b's type after the loop ends.
                        Dim fromSymbStep As VBSymbol = prjItem.FindSymbol(verifyArg.Operands(0).Symbol.Name, ctlSymbol)
                        ' A step that cannot be found makes the whole chain the C# equivalent of
                        ' Variant.
                        If fromSymbStep Is Nothing Then Return TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS("Variant")

                        ctlSymbol = fromSymbStep.EvalTypeSymbol(prjItem)

                        verifyArg = verifyArg.Operands(1)

                    End While

                    ' Evaluate the match
                    If ctlSymbol IsNot Nothing Then
                        Dim fromSymbStep As VBSymbol = prjItem.FindSymbol(verifyArg.Symbol.Name, ctlSymbol)
                        ' When the final member is not found, control drops to the default at the
                        ' end and returns the dot symbol's TypeName.
                        If fromSymbStep IsNot Nothing Then Return fromSymbStep.EvalInferredTypeNameCS(prjItem)
                    End If

                ElseIf symbType = SymbolKind.BinaryOperator Then
                    ' Both operand types are already in C# form, so the checks below compare
                    ' against C# keywords.
                    Dim t1 As String = Operands(0).GetRightmostOperand().GetTypeNameCS(prjItem, pendingSymbols)
                    Dim t2 As String = Operands(1).GetRightmostOperand().GetTypeNameCS(prjItem, pendingSymbols)
                    Select Case symbName
                        ' Power and real division always produce double, even for two int
                        ' operands.
                        Case "^", "/"
                            Return "double"

                        Case "+"
                            ' Only string + string stays a string; a mixed pair such as string +
                            ' int goes to PromoteTypeName.
                            If t1 = "string" AndAlso t2 = "string" Then
                                Return "string"
                            Else
                                Return PromoteTypeName(t1, t2, True)
                            End If

                        Case "-", "*"
                            Return PromoteTypeName(t1, t2, True)

                        ' Integer division and Mod become short when the promoted type is short,
                        ' bool or byte, and int otherwise; for example byte \ byte gives short.
                        Case "\", "mod"
                            t1 = PromoteTypeName(t1, t2, True)
                            Return Functions.IIF(IsAnyOf(t1, "short", "bool", "byte"), "short", "int")

                        ' Bitwise operators keep a promoted short, bool or byte type, so bool And
                        ' bool stays bool; anything wider becomes int.
                        Case "and", "or", "xor"
                            t1 = PromoteTypeName(t1, t2, True)
                            Return Functions.IIF(IsAnyOf(t1, "short", "bool", "byte"), t1, "int")

                        ' Comparison, logical and type-test operators always give bool.
                        Case "eqv", "imp", "=", "<>", "<", "<=", ">", ">=", "like", "typeof", "is"
                            Return "bool"

                        Case "&"
                            Return "string"

                    End Select
                ElseIf symbType = SymbolKind.LocalVar OrElse _
                       symbType = SymbolKind.ClassVar OrElse _
                       symbType = SymbolKind.Parameter OrElse _
                       symbType = SymbolKind.Function OrElse _
                       symbType = SymbolKind.Property Then

                    ' Return type of the variable
                    Dim outputType As String = .EvalInferredTypeName(prjItem, Nothing, pendingSymbols, _
                                                                     Not .IsArray OrElse (Operands.Count > 0))

                    ' The last flag passed to EvalInferredTypeName is false only for an array
                    ' symbol used without operands, a whole array rather than an indexed element
                    ' or a call.
                    Return TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(outputType)

                Elseif symbType = SymbolKind.Component Then

                    ' Objects have fixed type
                    Return TranslateHelpersCS.ConvertVBNETToCSharpTypeNameCS(ConvertTypeNameToNetTypeName(.TypeName))

                End If

                ' Return default type name
                Return TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(.TypeName)

            End If

        End With
    End Function


#Region "Construction"
    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>Constructor</summary>
    ''' <remarks>Used for prefix, postfix and generic names</remarks>
    ''' ----------------------------------------------------------------------------------------------------
    Public Sub New(ByVal symbol As VBSymbol, _
                    Optional ByVal kind As ArgumentKind = ArgumentKind.Scalar)

        ' Leaves Operands empty; callers that build prefix or postfix nodes add children
        ' afterwards.
        Me.Symbol = symbol
        Me.Kind = kind

    End Sub


    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>Constructor</summary>
    ''' <remarks>Used for binary operators</remarks>
    ''' ----------------------------------------------------------------------------------------------------
    Public Sub New(ByVal symbol As VBSymbol, _
                    ByVal leftOp As VBArgument, _
                    Optional ByVal rightOp As VBArgument = Nothing)

        ' Binary nodes always start as Scalar, whatever kind their operands have.
        Me.New(symbol, ArgumentKind.Scalar)
        ' Operands that are Nothing are skipped, so passing only leftOp gives a node with one
        ' operand, as the unary operator paths expect.
        If (leftOp IsNot Nothing) Then Me.Operands.Add(leftOp)
        If (rightOp IsNot Nothing) Then Me.Operands.Add(rightOp)

    End Sub
#End Region


#Region "Public functions"

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>Returns true if the symbol is referenced in the argument</summary>
    ''' <remarks></remarks>
    ''' ----------------------------------------------------------------------------------------------------
    Public Function ReferencesSymbol(ByVal symbol As VBSymbol, Optional ByVal recursive As Boolean = False) As Boolean

        ' Compares by reference (Is), so a different symbol object with the same name does not
        ' match.
        If Me.Symbol Is symbol Then Return True

        ' Without recursive only this node's own symbol is checked; with it the operands are
        ' searched depth-first and the search stops at the first hit.
        If recursive Then

            For Each arg As VBArgument In Operands
                If arg.ReferencesSymbol(symbol, recursive) Then Return True
            Next
        End If

        Return False
    End Function


    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>Returns true if the symbol references an array</summary>
    ''' <remarks></remarks>
    ''' ----------------------------------------------------------------------------------------------------
    Public Function IsArray(Optional ByRef parentArg As VBArgument = Nothing) As Boolean

        ' The check applies to the last member of a chain; parentArg receives the node to its
        ' left, so a caller can see which object the array belongs to.
        Dim rightmostArg As VBArgument = GetRightmostOperand(parentArg)

        With rightmostArg.Symbol
            ' An array counts as an array reference when it is not indexed (no operands) or when
            ' it is a function or property, which may take arguments and still return an array.
            If .IsArray AndAlso _
                  (rightmostArg.Operands.Count = 0 OrElse _
                  .IsKindOf(SymbolKind.Function, SymbolKind.Property)) Then Return True
        End With

        Return False
    End Function


    ''' <summary>
    ''' Propagates Variant-ness through the tree: a unary node follows its operand, a member chain
    ''' follows its right side, and a binary node is Variant if either side is, except for "is" and
    ''' "typeof".
    ''' </summary>
    Public Function IsVB6Variant() As Boolean

        If Symbol Is Nothing Then Return False
        If Symbol.IsVB6Variant Then Return True

        If Symbol.Kind = SymbolKind.UnaryOperator AndAlso Operands.Count = 1 Then
            Return Operands(0).IsVB6Variant
        ElseIf Symbol Is VBSymbol.DotSymbol Then
            Return Operands(1).IsVB6Variant
        ElseIf Symbol.Kind = SymbolKind.BinaryOperator AndAlso Operands.Count = 2 Then
            If Not IsAnyOf(Symbol.Name, "is", "typeof") Then
                ' Both sides must be non-Variant for a binary result to be non-Variant; one
                ' Variant side is enough to return True.
                If Not Operands(0).IsVB6Variant AndAlso Not Operands(1).IsVB6Variant Then Return False
                Return True
            End If
        End If

        Return False
    End Function

    Public Function IsLateBoundVariantMember(ByVal context As VBSymbol,
                                             Optional ByVal checkEmptyReturnValues As Boolean = False) As Boolean

        ' lateboundvariantmembers "result", "value", false

        ' Check, if the left side is also a member
        If Symbol.Name <> "." Then Return False

        Dim pr As VBPragma = context.SearchPragma("lateboundvariantmembers")

        ' Check, if a pragma for lateboundmembers exists
        If pr Is Nothing Then Return False

        ' we have a lookup expression (symbol.member)
        ' we have to check, if the rightmost symbol is the last member of the symbol chain
        Dim useLeftArgument As VBArgument = Nothing

        ' GetRightmostOperand fills useLeftArgument with the node directly left of the final
        ' member; for obj.result it leaves obj there and returns result.
        Dim useRightArgument As VBArgument = GetRightmostOperand(useLeftArgument)

        ' No left node, or a left node that is not Variant or Object, means the access cannot be
        ' late bound.
        If useLeftArgument Is Nothing OrElse Not useLeftArgument.Symbol.IsVariantOrObject Then Return False

        ' Check, if both symbols correspond to the patterns
        If Not ParseHelpers.IsWordMatch(useRightArgument.Symbol.Name, pr.Arguments(0)) Then Return False
        If useLeftArgument IsNot Me AndAlso Not ParseHelpers.IsWordMatch(useLeftArgument.Symbol.Name, pr.Arguments(1)) Then Return False

        If checkEmptyReturnValues AndAlso Not pr.GetBooleanArgument(2) Then Return False

        Return True
    End Function


    ''' <summary>
    ''' Walks down a member chain to its last element, stepping into Operands(1) for each dot and
    ''' recording Operands(0) as parentArg; With operators and parentheses are unwrapped to their
    ''' single operand and clear parentArg. For a.b.c it visits "."(a, "."(b, c)), then "."(b, c),
    ''' and returns c with parentArg = b.
    ''' </summary>
    Public Function GetRightmostOperand(Optional ByRef parentArg As VBArgument = Nothing) As VBArgument

        ' If this node is not a dot, With or parenthesis, it is returned at once and parentArg
        ' keeps whatever value the caller passed in.
        Dim retArg As VBArgument = Me

        Do
            If retArg.Symbol.Name = "." Then
                parentArg = retArg.Operands(0)
                retArg = retArg.Operands(1)
            ElseIf retArg.Symbol.Kind = SymbolKind.WithOperator Then
                retArg = retArg.Operands(0)
                parentArg = Nothing
            ElseIf retArg.Symbol.Name = "(" Then
                retArg = retArg.Operands(0)
                parentArg = Nothing
            Else
                Exit Do
            End If
        Loop

        Return retArg
    End Function

    ''' <summary>
    ''' Returns the VBSymbol of the node's type rather than a name, using VB6-style widening for
    ''' operators; Nothing means the type could not be decided.
    ''' </summary>
    Public Function GetTypeSymbol(ByVal prjItem As VBProjectItem) As VBSymbol

        Select Case Me.Symbol.Kind

            Case SymbolKind.Function, SymbolKind.Property, _
                 SymbolKind.TypeItem, _
                 SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, _
                 SymbolKind.Const, _
                 SymbolKind.Literal, _
                 SymbolKind.Component

                ' Return type name
                Return Symbol.EvalTypeSymbol(prjItem)


            Case SymbolKind.CompilerConst

                Return Symbol.EvalTypeSymbol(prjItem)


            Case SymbolKind.WithOperator

                ' A With operator is transparent: its type is its operand's type.
                Return Operands(0).GetTypeSymbol(prjItem)


            Case SymbolKind.EnumItem

                ' Enum items have type Integer
                Return VBSymbol.PrimitiveTypes("integer")


            Case SymbolKind.UnaryOperator

                Select Case Me.Symbol.Name
                    ' Sign operators, ByVal and parentheses pass their operand's type through
                    ' unchanged.
                    Case "-§", "+§", "byval", "("
                        ' Type of the operand
                        Return Operands(0).GetTypeSymbol(prjItem)

                    Case "not"
                        ' System type long
                        Return VBSymbol.PrimitiveTypes("long")

                    Case "typeof", "is"
                        '' Special operators with boolean answer
                        Return VBSymbol.PrimitiveTypes("boolean")

                    Case "addressof"

                        Return VBSymbol.PrimitiveTypes("long")

                    Case "new"

                        Return VBSymbol.PrimitiveTypes("object")


                End Select

            Case SymbolKind.BinaryOperator

                ' Both operand types are computed before the operator is examined, including for
                ' "." and ":=", which only use the right one.
                Dim t1 As VBSymbol = Operands(0).GetTypeSymbol(prjItem)
                Dim t2 As VBSymbol = Operands(1).GetTypeSymbol(prjItem)
                Select Case Me.Symbol.Name
                    Case ".", ":="
                        ' Take the type from the second operand
                        Return t2

                    Case "+", "-", "*"

                        ' A + is a string operation only when both type symbols are named String;
                        ' any other pair is treated as arithmetic.
                        If Me.Symbol.Name = "+" AndAlso _
                            Functions.EqualStrings(t1.Name, "String") AndAlso _
                            Functions.EqualStrings(t2.Name, "String") Then Return VBSymbol.PrimitiveTypes("string")

                        ' Avoid problem losing the precision when comparing doubles to longs
                        If IsAnyOf(t1.Name, "Single", "Double", "Variant") OrElse _
                           IsAnyOf(t2.Name, "Single", "Double", "Variant") Then
                            ' Any Single, Double or Variant side makes the result Double, so
                            ' Integer * Single gives Double while Integer + Long gives Long.
                            Return VBSymbol.PrimitiveTypes("double")

                        Else
                            Return VBSymbol.PrimitiveTypes("long")
                        End If

                    ' Integer division, Mod and the bitwise operators are all typed Long whatever
                    ' their operands.
                    Case "\", "mod", "and", "or", "xor"

                        ' System type long
                        Return VBSymbol.PrimitiveTypes("long")

                    Case "/", "^"

                        ' System type double
                        Return VBSymbol.PrimitiveTypes("double")

                    Case "=", "<>", ">", ">=", "<", "<=", "imp", "eqv", "like"

                        ' System type bool
                        Return VBSymbol.PrimitiveTypes("boolean")

                    Case "&"

                        Return VBSymbol.PrimitiveTypes("string")
                End Select
        End Select

        ' Kinds and operator names not listed above end here; the Stop only runs when
        ' ConditionalBreak(0) returns true.
        If ConditionalBreak(0) Then Stop
        ' Don't know the type
        Return Nothing

    End Function


    ''' <summary>
    ''' Collects every distinct symbol in the tree in pre-order into one collection, which is shared
    ''' through the recursion and created only at the top call.
    ''' </summary>
    Public Function GetAllSymbols(Optional ByVal symbols As VBSymbolCollection = Nothing) As VBSymbolCollection
        If (symbols Is Nothing) Then symbols = New VBSymbolCollection

        ' AddIfMissing keeps a symbol that appears more than once in the tree from being added
        ' twice.
        symbols.AddIfMissing(Symbol)

        For Each arg As VBArgument In Operands
            arg.GetAllSymbols(symbols)
        Next

        Return symbols
    End Function


    ''' <summary>
    ''' Returns the index of the top-level operand that holds symb, 0 if this node's own symbol is
    ''' symb, or -1 if it is not found; a match on the node itself and a match in the first operand
    ''' both give 0.
    ''' </summary>
    Public Function FindSymbol(ByVal symb As VBSymbol, ByVal recurse As Boolean) As Integer

        If Me.Symbol Is symb Then Return 0

        ' Try to find the symbol in the operands
        For i As Integer = 0 To Me.Operands.Count - 1

            With Me.Operands(i)
                If (.Symbol Is symb) Then Return i

                ' Operands without a symbol are skipped, both for the named-argument check and for
                ' the recursion.
                If .Symbol IsNot Nothing Then

                    ' Check if we have an added property value
                    If .Symbol.Name = ":=" AndAlso .Operands(1).Symbol Is symb Then Return i

                    If recurse Then
                        ' A hit deep inside an operand still returns that operand's top-level
                        ' index, not the nested position.
                        If .FindSymbol(symb, recurse) >= 0 Then Return i
                    End If

                End If

            End With
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Returns the default member this node refers to, except that a plain unindexed array never
    ''' refers to one, and an array-valued function or property only does when one of its operands
    ''' is the ")(" marker.
    ''' </summary>
    Public Function GetDefaultSymbol(ByVal prjItem As VBProjectItem, ByVal emptyName As Boolean) As VBSymbol
        If Symbol.IsArray Then

            ' Do not mark array as referencing the default symbol
            If Operands.Count = 0 Then
                Return Nothing
            Else

                ' Possible default access specified with empty parameters ()
                If Symbol.IsFunctionOrProperty Then
                    Dim found As Boolean = False
                    For Each arg As VBArgument In Operands
                        ' The loop does not stop at the first marker; any ")(" operand sets found.
                        If arg.Symbol.Name = ")(" Then found = True
                    Next
                    If Not found Then Return Nothing
                End If
            End If
        End If

        ' Non-array symbols, and arrays that pass the checks above, defer to the symbol's own
        ' GetDefaultSymbol.
        Return Symbol.GetDefaultSymbol(prjItem, emptyName)
    End Function

    Public Function SymbolIsArray() As Boolean
        ' Unlike IsArray, this looks only at this node's symbol, without walking a member chain,
        ' and accepts only a bare array with no operands.
        If Symbol Is Nothing OrElse Not Symbol.IsArray OrElse Operands.Count <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Parses a VB6 expression, searching names and creating arguments
    ''' </summary>
    ''' <param name="text">VB6 expression</param>
    ''' <param name="prjItem">Project item for</param>
    ''' <returns>Argument of a VBExpression </returns>
    Public Shared Function Parse(ByVal text As String, ByVal prjItem As VBProjectItem,
                                 Optional ByVal argKind As ArgumentKind = ArgumentKind.Scalar,
                                 Optional ByRef invalidAsCompileTimeExpression As Boolean = False) As VBArgument

        ' The expression is split into tokens and parsed from token 0 as a single argument of the
        ' requested kind.
        Dim tok As String() = ParseHelpers.GetTokens(text)
        Dim exPars As New ExpressionParser(prjItem)
        Dim arg As VBArgument

        arg = exPars.ParseArgument(tok, 0, argKind)
        ' The parser records whether the text is not a valid compile-time expression; the flag is
        ' copied to the ByRef parameter only after parsing finishes.
        invalidAsCompileTimeExpression = exPars.InvalidCompileTimeExpression
        Return arg
    End Function

    Public Shared Function EvaluateAndRender(ByVal text As String, ByVal prjItem As VBProjectItem,
                                 Optional ByVal argKind As ArgumentKind = ArgumentKind.Scalar,
                                 Optional ByRef invalidAsCompileTimeExpression As Boolean = False) As String

        ' Folds the text to a constant value and renders it back to source text with
        ' RenderConstantValue.
        Return RenderConstantValue(Evaluate(text, prjItem, argKind, invalidAsCompileTimeExpression))
    End Function

    Public Shared Function Evaluate(ByVal text As String, ByVal prjItem As VBProjectItem,
                                 Optional ByVal argKind As ArgumentKind = ArgumentKind.Scalar,
                                 Optional ByRef invalidAsCompileTimeExpression As Boolean = False
                                 ) As Object

        Dim arg As VBArgument = Parse(text, prjItem, argKind, invalidAsCompileTimeExpression)

        ' The instance Evaluate is called with its default throwOnError, so a non-constant text
        ' folds to 0 instead of throwing.
        Return arg.Evaluate(prjItem, argKind)
    End Function

    ''' <summary>
    ''' Folds the tree to a constant at translation time. Operators recurse into their operands,
    ''' constants and enum items are resolved through their stored values, and a node that cannot be
    ''' folded gives 0, or throws when throwOnError is set.
    ''' </summary>
    Public Function Evaluate(ByVal prjItem As VBProjectItem,
                                 Optional ByVal argKind As ArgumentKind = ArgumentKind.Scalar,
                                 Optional ByVal throwOnError As Boolean = False
                                 ) As Object

        ' Literals and the special values Nothing, Empty and Null return the literal value stored
        ' in the symbol.
        If Symbol.Kind = SymbolKind.Literal OrElse IsAnyOf(Symbol.Name, "Nothing", "Empty", "Null") Then
            Return Symbol.GetLiteralValue
        End If


        ' A symbol whose stored value text is a special value returns that text as a string, for
        ' example "Nothing".
        If Symbol.Value IsNot Nothing Then
            If IsAnyOf(Symbol.Value.ToString, "Nothing", "Empty", "Null") Then
                Return Symbol.Value.ToString
            End If
        End If

        Select Case Symbol.Kind

            Case SymbolKind.Const, SymbolKind.CompilerConst
                ' The constant's defining text is parsed and folded again with Scalar kind;
                ' throwOnError is not passed on, so a non-constant definition yields 0.
                Return Evaluate(Symbol.Value.ToString, prjItem, ArgumentKind.Scalar, Nothing)

            Case SymbolKind.ClassVar
                ' A class variable carrying a VB6TranslateAttribute yields the attribute's
                ' ConstantValue; any other stored Value is returned as it is.
                Dim attr As VB6Library.VB6TranslateAttribute = TryCast(Symbol.Value, VB6Library.VB6TranslateAttribute)
                If attr IsNot Nothing Then
                    Return attr.ConstantValue
                Else
                    Return Symbol.Value
                End If

            Case SymbolKind.EnumItem
                Return EvaluateEnum(Symbol, prjItem)

            Case SymbolKind.UnaryOperator

                ' The operand of a unary operator is always evaluated as Scalar, whatever kind was
                ' requested for this node.
                Dim left As Object = Operands(0).Evaluate(prjItem, ArgumentKind.Scalar, throwOnError)

                Select Case Symbol.Name
                    Case "+§"
                        Return left
                    Case "-§"
                        ' Negation is done in Double and converted back to the operand's runtime
                        ' type, so Integer 5 gives Integer -5.
                        Return Convert.ChangeType(-CDbl(left), left.GetType)
                    Case "not"
                        ' Not is bitwise on a 32-bit integer, so Not 0 gives -1 and Not -1 gives
                        ' 0.
                        Return Not CInt(left)
                    Case "("
                        Return left
                End Select

            Case SymbolKind.BinaryOperator

                ' Both operands are folded with the same kind as this node.
                Dim left As Object = Operands(0).Evaluate(prjItem, argKind, throwOnError)
                Dim right As Object = Operands(1).Evaluate(prjItem, argKind, throwOnError)

                ' In compiler directives the operands of the operators IsBooleanOperator accepts
                ' are replaced by lower-cased strings, so "Win32" = "win32" compares equal and
                ' numbers are then compared as text.
                If argKind = ArgumentKind.CompilerDirective AndAlso IsBooleanOperator(Symbol.Name) Then
                    left = FixNullString(left).ToLower
                    right = FixNullString(right).ToLower
                End If

                Select Case Symbol.Name

                    Case "^"
                        Return CDbl(left) ^ CDbl(right)
                    Case "+"
                        ' + falls back to string concatenation when either side is not numeric, so
                        ' "a" + 1 gives "a1".
                        If Not IsNumeric(left) OrElse Not IsNumeric(right) Then Return CStr(left) & CStr(right)
                        ' The sum is computed in Double and PromoteValueType receives both operand
                        ' runtime types to choose the result type.
                        Return PromoteValueType(CDbl(left) + CDbl(right), left.GetType, right.GetType)
                    Case "&"
                        Return CStr(left) & CStr(right)

                    Case "-"
                        Return PromoteValueType(CDbl(left) - CDbl(right), left.GetType, right.GetType)

                    Case "*"
                        Return PromoteValueType(CDbl(left) * CDbl(right), left.GetType, right.GetType)

                    Case "/"
                        Return CDbl(left) / CDbl(right)

                    Case "\"
                        ' CInt rounds before dividing, so 7.5 \ 2 becomes 8 \ 2 = 4.
                        Return CInt(left) \ CInt(right)

                    Case "mod"
                        Return PromoteValueType(CDbl(left) Mod CDbl(right), left.GetType, right.GetType)

                    Case "and"
                        Return CInt(left) And CInt(right)

                    Case "or"
                        Return CInt(left) Or CInt(right)

                    Case "xor"
                        Return CInt(left) Xor CInt(right)

                    Case "eqv"
                        ' Not (left Xor right) is the bitwise equivalence, and the result is True
                        ' when it is nonzero; for -1 eqv -1 the Xor is 0, Not 0 is -1, so the
                        ' result is True.
                        Return Not ((Not (CInt(left) Xor CInt(right))) = 0)

                    Case "imp"
                        ' Implication is True when (Not left) Or right is nonzero; with left 0 and
                        ' right 0 this is -1 Or 0 = -1, so the result is True.
                        Return Not (((Not CInt(left)) Or CInt(right)) = 0)

                    Case "="
                        ' Equality compares the string forms, so the number 2 and the string "2"
                        ' are equal.
                        Return CStr(left) = CStr(right)

                    Case "<>"
                        Return Not CStr(left) = CStr(right)

                    Case "<"
                        ' Relational operators compare as numbers only when both sides pass
                        ' IsNumeric, so "10" < 9 is False; otherwise they compare the string
                        ' forms.
                        If IsNumeric(left) AndAlso IsNumeric(right) Then Return CDbl(left) < CDbl(right)
                        Return CStr(left) < CStr(right)

                    Case ">"
                        If IsNumeric(left) AndAlso IsNumeric(right) Then Return CDbl(left) > CDbl(right)
                        Return CStr(left) > CStr(right)

                    Case "<="
                        If IsNumeric(left) AndAlso IsNumeric(right) Then Return CDbl(left) <= CDbl(right)
                        Return CStr(left) <= CStr(right)

                    Case ">="
                        If IsNumeric(left) AndAlso IsNumeric(right) Then Return CDbl(left) >= CDbl(right)
                        Return CStr(left) >= CStr(right)
                End Select

            Case SymbolKind.Function

                ' Only functions called with exactly one argument are folded; any other call falls
                ' through to the non-constant result.
                If Operands.Count <> 1 Then Exit Select

                Dim value As Object = Operands(0).Evaluate(prjItem, argKind, throwOnError)

                Select Case Symbol.Name.ToLower
                    Case "len"
                        ' The argument is converted to a string first, so Len(123) gives 3.
                        Return Len(CStr(value))
                    Case "lenb"
                        ' Counts two bytes per character, so LenB("abc") gives 6.
                        Return Len(CStr(value)) * 2
                    Case "abs"
                        ' The absolute value keeps the argument's runtime type, as in the unary
                        ' minus case.
                        Return Convert.ChangeType(Math.Abs(CDbl(value)), value.GetType)
                    Case "sgn"
                        ' Math.Sign returns an Integer of -1, 0 or 1, whatever the argument's
                        ' type.
                        Return Math.Sign(CDbl(value))
                End Select

        End Select

        ' Unhandled kinds end here, as do operator or function names with no matching case, such
        ' as "like" or unary "new"; the Stop only runs when ConditionalBreak(1) returns true.
        If ConditionalBreak(1) Then Stop
        If throwOnError Then Throw New ArgumentException("Non-constant expression")
        Return 0
    End Function


    ''' <summary>
    ''' Infers the node's result type as a VB.NET-style type name ("Integer", "Boolean", "Double",
    ''' "String"); GetTypeNameCS follows the same rules for C# names.
    ''' </summary>
    Public Function GetTypeName(ByVal prjItem As VBProjectItem,
                                ByVal pendingSymbols As Stack(Of VBSymbol)) As String

        With Me.Symbol

            Dim symbName As String = .Name
            Dim symbType As SymbolKind = .Kind
            Dim symbValue As Object = .Value

            ' The special values Nothing, Empty and Null are typed Object.
            If IsAnyOf(symbName, "Nothing", "Empty", "Null") Then Return "Object"

            ' A class yields its full dotted name if it has one, otherwise its .NET name.
            If .IsClass() Then
                Dim className As String = .FullName
                If className.Contains(".") Then Return className
                Return .NetName
            End If

            If symbType = SymbolKind.Literal Then
                Dim value As Object = .GetLiteralValue()

                ' A literal's type name comes straight from its runtime value.
                Return ParseHelpers.GetConstantTypeName(value, True)
            Else
                If symbValue IsNot Nothing Then

                    If IsAnyOf(symbValue.ToString, "Nothing", "Empty", "Null") Then Return "Object"

                End If

                If symbType = SymbolKind.Const OrElse symbType = SymbolKind.CompilerConst Then

                    ' A constant's defining text is folded again so that the type follows the
                    ' folded value.
                    Dim value As Object = Evaluate(symbValue.ToString, prjItem, ArgumentKind.Scalar, Nothing)

                    Return ParseHelpers.GetConstantTypeName(value, True)

                ElseIf symbType = SymbolKind.Enum OrElse symbType = SymbolKind.EnumItem Then
                    ' Enum type
                    Return "Integer"

                ElseIf symbType = SymbolKind.UnaryOperator Then
                    ' The operand's type is taken from its rightmost member, so a chain takes the
                    ' type of its last element.
                    Dim opType As String = Operands(0).GetRightmostOperand().GetTypeName(prjItem, pendingSymbols)
                    Select Case Me.Symbol.Name
                        Case "+§", "-§" ' Unary signs
                            ' Type of the operand
                            Return opType

                        Case "not"
                            ' Not keeps Short and Boolean operands and widens every other operand
                            ' to Integer.
                            Return Functions.IIF(IsAnyOf(opType, "Short", "Boolean"), opType, "Integer")

                        Case "("
                            ' Type of the operand
                            Return opType

                        Case "addressof"
                            Return "Integer"

                        Case "new"
                            ' type of the operand
                            Return opType

                    End Select
                ElseIf symbType = SymbolKind.BinaryOperator Then
                    ' Both sides are typed by their rightmost member before the operator is
                    ' examined.
                    Dim t1 As String = Operands(0).GetRightmostOperand().GetTypeName(prjItem, pendingSymbols)
                    Dim t2 As String = Operands(1).GetRightmostOperand().GetTypeName(prjItem, pendingSymbols)
                    Select Case symbName
                        Case "^", "/"
                            Return "Double"

                        Case "+"
                            ' Only String + String stays String; every other pair goes to
                            ' PromoteTypeName.
                            If t1 = "String" AndAlso t2 = "String" Then
                                Return "String"

                            Else
                                Return PromoteTypeName(t1, t2, True)
                            End If

                        Case "-", "*"
                            Return PromoteTypeName(t1, t2, True)

                        Case "\", "mod"
                            t1 = PromoteTypeName(t1, t2, True)
                            ' Integer division and Mod give Short when the promoted type is Short,
                            ' Boolean or Byte, and Integer otherwise.
                            Return Functions.IIF(IsAnyOf(t1, "Short", "Boolean", "Byte"), "Short", "Integer")

                        Case "and", "or", "xor"
                            t1 = PromoteTypeName(t1, t2, True)
                            ' Bitwise operators keep a promoted Short, Boolean or Byte type, so
                            ' Boolean Or Boolean stays Boolean.
                            Return Functions.IIF(IsAnyOf(t1, "Short", "Boolean", "Byte"), t1, "Integer")

                        Case "eqv", "imp", "=", "<>", "<", "<=", ">", ">=", "like", "typeof", "is"
                            Return "Boolean"

                        Case "&"
                            Return "String"

                        ' Here the member chain is a binary operator case; if t1 does not name a
                        ' known type, the type symbol is taken from the symbol of the left side's
                        ' rightmost operand instead.
                        Case "."
                            Dim fromSymb As VBSymbol = prjItem.FindTypeSymbol(t1)

                            ' Start with operand symbol
                            If fromSymb Is Nothing Then fromSymb = Operands(0).GetRightmostOperand.Symbol.EvalTypeSymbol(prjItem)

                            ' The walk starts on the right side of the outermost dot and resolves
                            ' each step as a member of the current type.
                            Dim verifyArg As VBArgument = Operands(1)

                            While (Not fromSymb Is Nothing) AndAlso verifyArg.Symbol.Name = "."

                                ' Each step's name is looked up as a member of the type reached so
                                ' far; the chain then continues in that member's type.
                                Dim fromSymbStep As VBSymbol = prjItem.FindSymbol(verifyArg.Operands(0).Symbol.Name, fromSymb, False)

                                ' A step that cannot be resolved makes the whole chain Variant.
                                If fromSymbStep Is Nothing Then Return "Variant"

                                fromSymb = fromSymbStep.EvalTypeSymbol(prjItem)

                                verifyArg = verifyArg.Operands(1)

                            End While

                            ' Evaluate the match
                            If (Not fromSymb Is Nothing) Then
                                Dim fromSymbStep As VBSymbol = prjItem.FindSymbol(verifyArg.Symbol.Name, fromSymb, False)
                                ' A resolved final member gives its inferred type name.
                                If fromSymbStep IsNot Nothing Then Return fromSymbStep.EvalInferredTypeName(prjItem)
                            End If

                            ' If the final member cannot be resolved and the dot symbol has no
                            ' TypeName, the right side's own type name is used; otherwise control
                            ' falls to the dot symbol's TypeName below.
                            If Me.Symbol.TypeName = "" AndAlso t2 <> "" Then Return t2

                    End Select
                ElseIf symbType = SymbolKind.LocalVar OrElse _
                       symbType = SymbolKind.ClassVar OrElse _
                       symbType = SymbolKind.Parameter OrElse _
                       symbType = SymbolKind.Function OrElse _
                       symbType = SymbolKind.Property Then


                    ' Return type of the variable, exposed in VB.NET format
                    Return .EvalInferredTypeName(prjItem, Nothing, pendingSymbols, Not .IsArray OrElse (Operands.Count > 0))

                Elseif symbType = SymbolKind.Component Then

                    ' Objects have fixed type
                    Return TranslateHelpers.ConvertTypeNameToNetTypeName(.TypeName)

                End If

                ' Return default type name
                Return .TypeName

            End If

        End With
    End Function

    ''' <summary>
    ''' Works out an enum item's integer value: an explicit value is folded directly; otherwise the
    ''' item is located among its parent's members and counted from the last member before it that
    ''' has an explicit value. For Enum E with A = 5, B, C, item C takes A's value 5 plus 2, giving
    ''' 7.
    ''' </summary>
    Private Shared Function EvaluateEnum(ByVal symbol As VBSymbol, ByVal prjItem As VBProjectItem) As Integer

        If symbol.Value IsNot Nothing AndAlso symbol.Value.ToString.Length > 0 Then
            ' The explicit value text is folded like any constant and converted with CInt.
            Return CInt(Evaluate(symbol.Value.ToString, prjItem, ArgumentKind.Scalar, Nothing))
        End If

        ' Starts at -1 so that the first member counts as 0 when no member before it has an
        ' explicit value.
        Dim value As Integer = -1
        Dim lastEvaluated As VBSymbol = Nothing

        For Each sub1 As VBSymbol In symbol.ParentSymbol.Symbols

            value += 1
            If sub1 Is symbol Then
                If lastEvaluated Is Nothing Then
                    Return value
                Else
                    ' Recurses into the last explicitly valued member and adds the distance to
                    ' this item.
                    Return EvaluateEnum(lastEvaluated, prjItem) + value
                End If
            End If

            If sub1.Value IsNot Nothing AndAlso sub1.Value.ToString.Length > 0 Then
                lastEvaluated = sub1
                ' An explicit value restarts the count, so value becomes the offset from this
                ' member.
                value = 0
            End If

        Next

        ' Reached only when the symbol is not among its parent's members; the Stop only runs when
        ' ConditionalBreak(1) returns true, and the value is then 0.
        If ConditionalBreak(1) Then Stop
        Return 0

    End Function

    ''' <summary>
    ''' Parses the text the same way as Parse, then renders it as target code with an
    ''' ExpressionConverter built on a new CodeGenerator for the project item; the compile-time
    ''' validity flag from the parser is not reported here.
    ''' </summary>
    Public Shared Function ConvertConstantExpression(ByVal text As String, ByVal prjItem As VBProjectItem) As String

        Dim tok As String() = ParseHelpers.GetTokens(text)
        Dim exPars As New ExpressionParser(prjItem)
        Dim arg As VBArgument = exPars.ParseArgument(tok, 0, ArgumentKind.Scalar)
        Dim cg As New CodeGenerator(prjItem)
        Dim exConv As New ExpressionConverter(cg)
        Return exConv.ConvertArgument(arg, ArgumentKind.Scalar, Nothing, Nothing)

    End Function
#End Region

End Class
