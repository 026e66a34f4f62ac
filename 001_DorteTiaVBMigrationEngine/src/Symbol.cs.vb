Imports DorteTia.VB6Library
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

''' <summary>
''' A symbol associated with the VB module parsed.
''' </summary>
Partial Public Class VBSymbol
  Implements ICloneable

  ''' <summary>
  ''' Shared field initializers run before the Shared Sub New body, while PrimitiveTypes is not yet
  ''' filled; VoidSymbol has no .NET type, so the constructor performs no table lookup for it.
  ''' </summary>
  Public Shared ReadOnly VoidSymbol As New VBSymbol("void", SymbolKind.PrimitiveType)
  ''' <summary>
  ''' Built without a .NET type so the constructor skips the PrimitiveTypes lookup; its TypeSymbol
  ''' is attached to Double at the end of the shared constructor, once the table exists.
  ''' </summary>
  Public Shared ReadOnly SurelyAdditionSymbol As New VBSymbol("++", SymbolKind.BinaryOperator, Nothing, Nothing)

  ''' <summary>
  ''' Source name as written; lowercased copies of such names key the shared PrimitiveTypes and
  ''' LanguageOperators tables, and an empty name marks unnamed symbols such as the cloned default
  ''' property.
  ''' </summary>
  Public Name As String = ""
  Public Kind As SymbolKind = SymbolKind.Unknown
  ''' <summary>
  ''' Bit flags combined with SetModifiers and removed with ClearModifiers; some of them, such as
  ''' Disposable and RequiresGetPutSupport, are also written back by query methods so later calls
  ''' can return early.
  ''' </summary>
  Public Modifiers As SymbolModifiers = SymbolModifiers.None
  ''' <summary>
  ''' None means no explicit scope; the second constructor fills a default for members, and IsPublic
  ''' interprets None according to Kind.
  ''' </summary>
  Public Scope As SymbolScope = SymbolScope.None
  ''' <summary>
  ''' Declaring statement; IsAssigned starts scanning after its StatementIndex, so a method symbol
  ''' without one reports its parameters as not assigned.
  ''' </summary>
  Public Statement As VBStatement
  Public ParentSymbol As VBSymbol
  Public RenamedSymbols As New StringDictionary(Of VBSymbol)
  ''' <summary>
  ''' Multi-purpose payload whose meaning depends on Kind and modifiers: an Integer rank or a
  ''' VBArgument() of bounds for arrays, a .NET Type for external types, a VB6TranslateAttribute,
  ''' the owning VBProjectItem, "library#entry" text for Declares, default-value text for optional
  ''' parameters, or a literal value. Many members test its runtime type before using it.
  ''' </summary>
  Public Value As Object = ""
  ''' <summary>
  ''' VB6 type name, possibly with a fixed-length suffix such as "String*20"; derived from the name
  ''' by the constructor and from NetType by EvalTypeSymbol when empty.
  ''' </summary>
  Public TypeName As String = ""
  ''' <summary>
  ''' Underlying .NET type when known; for arrays CreateChildSymbols stores the element type and
  ''' sets the Array modifier instead.
  ''' </summary>
  Public NetType As Type
  ''' <summary>
  ''' Resolved type symbol; EvalTypeSymbol fills it on demand and returns it unchanged once set, so
  ''' predicates that read it may see Nothing until that has run.
  ''' </summary>
  Public TypeSymbol As VBSymbol
  Public CodeMetrics As VBCodeMetrics
  ''' <summary>
  ''' Symbols whose code references this one; EvalInferredTypeName scans each of them and
  ''' IsReferenced follows them recursively.
  ''' </summary>
  Public ReferencingSymbols As VBSymbolCollection
  ''' <summary>
  ''' Symbols this one references; IsAssigned treats any entry as proof that a parameter is
  ''' assigned.
  ''' </summary>
  Public ReferencedSymbols As VBSymbolCollection

  ''' <summary>
  ''' Created on first access to Symbols; HasSymbols and ParametersCount test the field directly to
  ''' avoid allocating it.
  ''' </summary>
  Private m_Symbols As VBSymbolCollection
  Private m_Pragmas As VBPragmaCollection
  ''' <summary>
  ''' Nothing means GetNetName has not run yet; NetName fills it once, and the setter can override
  ''' it.
  ''' </summary>
  Private m_NetName As String = Nothing

  ''' <summary>
  ''' Keyed by lowercase name; "integer" maps to Short and "long" to Integer, matching VB6 widths.
  ''' </summary>
  Public Shared PrimitiveTypes As New StringDictionary(Of VBSymbol)
  ''' <summary>
  ''' Keyed by lowercase operator or keyword text and filled once by the shared constructor.
  ''' </summary>
  Public Shared LanguageOperators As New StringDictionary(Of VBSymbol)
  Public Shared EmptySymbol As VBSymbol
  Public Shared WithSymbol As VBSymbol
  Public Shared DotSymbol As VBSymbol
  Public Shared MissingValueSymbol As VBSymbol
  Public Shared NamedArgument As VBSymbol
  Public Shared BooleanOperator As VBSymbol
  Public Shared ConcatenationOperator As VBSymbol

  ''' <summary>
  ''' Populates the shared tables. Primitive types are added before the operators are constructed,
  ''' so the instance constructor can map each operator's .NET type to an existing PrimitiveTypes
  ''' entry.
  ''' </summary>
  Shared Sub New()

    ' Empty names bypass the literal type detection in the constructor, so these two symbols keep
    ' NetType and TypeSymbol empty.
    VBSymbol.EmptySymbol = New VBSymbol("", SymbolKind.Literal, "")
    VBSymbol.WithSymbol = New VBSymbol("", SymbolKind.WithOperator, "")

    ' Currency maps to Decimal; Variant, Any and IUnknown all map to Object; "String*" stands for
    ' fixed-length strings backed by VB6FixedString.
    For Each symb In New VBSymbol() {
        New VBSymbol("Byte", SymbolKind.PrimitiveType, GetType(Byte)),
        New VBSymbol("Boolean", SymbolKind.PrimitiveType, GetType(Boolean)),
        New VBSymbol("Integer", SymbolKind.PrimitiveType, GetType(Short)),
        New VBSymbol("Long", SymbolKind.PrimitiveType, GetType(Integer)),
        New VBSymbol("Single", SymbolKind.PrimitiveType, GetType(Single)),
        New VBSymbol("Double", SymbolKind.PrimitiveType, GetType(Double)),
        New VBSymbol("Currency", SymbolKind.PrimitiveType, GetType(Decimal)),
        New VBSymbol("Date", SymbolKind.PrimitiveType, GetType(Date)),
        New VBSymbol("String", SymbolKind.PrimitiveType, GetType(String)),
        New VBSymbol("Object", SymbolKind.PrimitiveType, GetType(Object)),
        New VBSymbol("Variant", SymbolKind.PrimitiveType, GetType(Object)),
        New VBSymbol("IUnknown", SymbolKind.PrimitiveType, GetType(Object)),
        New VBSymbol("Any", SymbolKind.PrimitiveType, GetType(Object)),
        New VBSymbol("String*", SymbolKind.PrimitiveType, GetType(VB6FixedString))}
      ' Lowercased keys let later lookups such as PrimitiveTypes("double") ignore the casing used
      ' in the source.
      VBSymbol.PrimitiveTypes.Add(symb.Name.ToLower, symb)
    Next

    ' The third argument goes into Value and the fourth becomes NetType. For example, "\" gets
    ' Int32 and therefore the "long" TypeSymbol, while "&" gets String and the "string" one.
    ' Entries without a .NET type get no TypeSymbol.
    For Each symb In New VBSymbol() {
        New VBSymbol("^", SymbolKind.BinaryOperator, 30, GetType(Double)),
        New VBSymbol("*", SymbolKind.BinaryOperator, 20, GetType(Double)),
        New VBSymbol("/", SymbolKind.BinaryOperator, 20, GetType(Double)),
        New VBSymbol("\", SymbolKind.BinaryOperator, 20, GetType(Int32)),
        New VBSymbol("mod", SymbolKind.BinaryOperator, 20, GetType(Double)),
        New VBSymbol("+", SymbolKind.BinaryOperator, 18, GetType(Double)),
        New VBSymbol("-", SymbolKind.BinaryOperator, 18, GetType(Double)),
        New VBSymbol("&", SymbolKind.BinaryOperator, 12, GetType(String)),
        New VBSymbol("like", SymbolKind.BinaryOperator, 11, GetType(Boolean)),
        New VBSymbol("is", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol("=", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol("<>", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol("<", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol("<=", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol(">", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol(">=", SymbolKind.BinaryOperator, 10, GetType(Boolean)),
        New VBSymbol("not", SymbolKind.UnaryOperator, 8, GetType(Int32)),
        New VBSymbol("and", SymbolKind.BinaryOperator, 7, GetType(Int32)),
        New VBSymbol("or", SymbolKind.BinaryOperator, 6, GetType(Int32)),
        New VBSymbol("xor", SymbolKind.BinaryOperator, 6, GetType(Int32)),
        New VBSymbol("imp", SymbolKind.BinaryOperator, 4, GetType(Boolean)),
        New VBSymbol("eqv", SymbolKind.BinaryOperator, 4, GetType(Boolean)),
        New VBSymbol("typeof", SymbolKind.BinaryOperator, 30, GetType(Boolean)),
        New VBSymbol("addressof", SymbolKind.UnaryOperator, 30, GetType(Int32)),
        New VBSymbol("new", SymbolKind.UnaryOperator, 30, GetType(Object)),
        New VBSymbol("byval", SymbolKind.UnaryOperator, 8, GetType(Int32)),
        New VBSymbol("(", SymbolKind.UnaryOperator, -1),
        New VBSymbol(")", SymbolKind.BinaryOperator, -1),
        New VBSymbol(",", SymbolKind.UnaryOperator, -1),
        New VBSymbol(".", SymbolKind.BinaryOperator, 50),
        New VBSymbol("!", SymbolKind.BinaryOperator, 50),
        New VBSymbol("+§", SymbolKind.UnaryOperator, 40, GetType(Double)),
        New VBSymbol("-§", SymbolKind.UnaryOperator, 40, GetType(Double)),
        New VBSymbol("=§", SymbolKind.BinaryOperator, -1),
        New VBSymbol("start§", SymbolKind.BinaryOperator, -2),
        New VBSymbol("end§", SymbolKind.BinaryOperator, -1),
        New VBSymbol(":=", SymbolKind.BinaryOperator, 1),
        New VBSymbol("MissingValue6", SymbolKind.Const, Nothing, GetType(Object)),
        New VBSymbol(" ", SymbolKind.Const, Nothing, GetType(Object)), ' used to mark missing values (e.g. in array slicings)
        New VBSymbol("Nothing", SymbolKind.Literal),
        New VBSymbol("True", SymbolKind.Literal, True, GetType(Boolean)),
        New VBSymbol("False", SymbolKind.Literal, False, GetType(Boolean)),
        New VBSymbol("SPC(0)", SymbolKind.Literal, False, GetType(String))}
      ' Keys are lowercased, so "Mod", "MOD" and "mod" resolve to the same entry, and
      ' MissingValue6 is retrieved below as "missingvalue6".
      VBSymbol.LanguageOperators.Add(symb.Name.ToLower, symb)
    Next

    ' Cached shortcuts into the operator table; each lookup uses the lowercase key produced above.
    DotSymbol = LanguageOperators(".")
    MissingValueSymbol = LanguageOperators("missingvalue6")
    NamedArgument = LanguageOperators(":=")
    BooleanOperator = LanguageOperators(">=")
    ConcatenationOperator = LanguageOperators("&")

    ' Assigned here because PrimitiveTypes was still unfilled when this shared field was
    ' initialized.
    SurelyAdditionSymbol.TypeSymbol = VBSymbol.PrimitiveTypes("double")
  End Sub

  ''' <summary>
  ''' Creates a Symbol with given name, kind, value and .NET type.
  ''' </summary>
  Public Sub New(name As String, kind As SymbolKind, Optional Value As Object = Nothing, Optional netType As Type = Nothing)
    MyBase.New()
    ' A non-empty literal without an explicit type takes the type that
    ' ParseHelpers.GetConstantType derives from its text; empty literals such as EmptySymbol stay
    ' untyped.
    If netType Is Nothing AndAlso kind = SymbolKind.Literal AndAlso name.Length > 0 Then netType = ParseHelpers.GetConstantType(name)
    Me.Name = name
    Me.Kind = kind
    Me.Value = Value
    Me.NetType = netType
    ' Maps the .NET type back to its VB6 primitive: Int16 becomes Integer and Int32 becomes Long.
    ' Types outside this list, such as Byte, Single or Decimal, leave TypeSymbol empty for
    ' EvalTypeSymbol to resolve later.
    If netType Is GetType(Int16) Then
      Me.TypeSymbol = PrimitiveTypes("integer")
    ElseIf netType Is GetType(Int32) Then
      Me.TypeSymbol = PrimitiveTypes("long")
    ElseIf netType Is GetType(Double) Then
      Me.TypeSymbol = PrimitiveTypes("double")
    ElseIf netType Is GetType(Boolean) Then
      Me.TypeSymbol = PrimitiveTypes("boolean")
    ElseIf netType Is GetType(String) Then
      Me.TypeSymbol = PrimitiveTypes("string")
    ElseIf netType Is GetType(Date) Then
      Me.TypeSymbol = PrimitiveTypes("date")
    ElseIf netType Is GetType(Object) Then
      Me.TypeSymbol = PrimitiveTypes("object")
    End If
  End Sub
  ' <summary>
  ' Creates a Symbol with given name, kind and value. The TypeName is parsed from the name.
  ' </summary>
  Public Sub New(name As String, statement As VBStatement, parent As VBSymbol, kind As SymbolKind, Optional scope As SymbolScope = SymbolScope.None, Optional modifiers As SymbolModifiers = SymbolModifiers.None, Optional implicitTypes As String() = Nothing)
    MyBase.New()
    ' Fills a default scope only when none was given. A Const declared outside a code block
    ' becomes Private, while one inside a procedure or without a parent keeps None. Procedures,
    ' properties and events become Public, and so do Enum and Type declarations.
    If scope = SymbolScope.None Then
      Select Case kind
        Case SymbolKind.Const
          If parent Is Nothing OrElse parent.IsCodeBlock Then Exit Select
          scope = SymbolScope.Private
        Case SymbolKind.Sub, SymbolKind.Function, SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet, SymbolKind.Event
          scope = SymbolScope.Public
        Case SymbolKind.Enum, SymbolKind.Type
          scope = SymbolScope.Public
      End Select
    End If
    Me.Name = name
    Me.Statement = statement
    Me.ParentSymbol = parent
    Me.Kind = kind
    Me.Scope = scope
    Me.Modifiers = modifiers

    ' Constructing a symbol with a parent or a statement also registers it there, so callers must
    ' not add it again; CreateChildSymbols passes a Nothing parent when it wants to control
    ' registration itself.
    If parent IsNot Nothing Then parent.Symbols.Add(Me)
    If statement IsNot Nothing Then statement.Symbols.Add(Me)

    ' Only kinds that carry a type derive TypeName from the name through
    ' ParseHelpers.TypeCharToTypeName; constants get no implicit type list, so only the name
    ' itself decides their type.
    If Me.IsTypeRequired AndAlso Me.Name.Length > 0 Then
      If Kind = SymbolKind.Const Then implicitTypes = Nothing       ' do not honor suffixes typechars for constants
      Me.TypeName = ParseHelpers.TypeCharToTypeName(Me.Name, implicitTypes)
    End If
  End Sub

  ' returns a copy of this symbol
  Public Function Clone() As VBSymbol
    Return CType(ObjectClone(), VBSymbol)
  End Function

  ''' <summary>
  ''' Value holds either a .NET Type, whose VB6TranslateAttribute is read, or the attribute itself
  ''' as stored by CreateChildSymbols; any other Value yields Nothing.
  ''' </summary>
  Friend Function GetTranslateAttribute() As VB6TranslateAttribute
    Dim attr As VB6TranslateAttribute = Nothing

    Dim ty As Type = TryCast(Value, Type)
    If ty IsNot Nothing Then
      attr = GetCustomAttribute(Of VB6TranslateAttribute)(ty)
    Else
      attr = TryCast(Value, VB6TranslateAttribute)
    End If
    Return attr
  End Function

#Region "Symbols"

  ''' <summary>
  ''' Returns true if the Symbol has subSymbols
  ''' </summary>
  Public ReadOnly Property HasSymbols As Boolean
    Get
      ' Tests the backing field, so the check never allocates an empty collection.
      Return m_Symbols IsNot Nothing AndAlso m_Symbols.Count > 0
    End Get
  End Property

  ''' <summary>
  ''' Gets the subSymbols of current Symbol
  ''' </summary>
  Public ReadOnly Property Symbols As VBSymbolCollection
    Get
      ' Because creation is lazy, reading Symbols on a leaf symbol allocates an empty collection;
      ' use HasSymbols for a check without that side effect.
      If m_Symbols Is Nothing Then m_Symbols = New VBSymbolCollection
      Return m_Symbols
    End Get
  End Property

  ''' <summary>
  ''' Gets the number of subSymbols of kind Parameter.
  ''' </summary>
  Public ReadOnly Property ParametersCount As Integer
    Get
      ' Parameters builds a new filtered collection on every access, so the count is computed
      ' afresh on each call.
      If HasSymbols Then Return Parameters.Count
      Return 0
    End Get
  End Property

  ''' <summary>
  ''' Gets the collection of subSymbols of kind Parameter.
  ''' </summary>
  Public ReadOnly Property Parameters As VBSymbolCollection
    Get
      ' Returns a new collection in child order on each access; callers that index Parameters
      ' inside loops rebuild it every time.
      Dim result As New VBSymbolCollection

      If Me.HasSymbols Then
        For Each subSymbol As VBSymbol In Me.Symbols
          If subSymbol.Kind = SymbolKind.Parameter Then
            result.Add(subSymbol)
          End If
        Next
      End If
      Return result
    End Get
  End Property

  ''' <summary>
  ''' Gets the last parameter of kind Parameter
  ''' </summary>
  Public ReadOnly Property LastParameter As VBSymbol
    Get
      ' Returns Nothing for symbols without parameters.
      If ParametersCount > 0 Then Return Parameters(ParametersCount - 1)
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Returns the index of the last parameter that cannot be rendered as optional, or -1.
  ''' </summary>
  Public ReadOnly Property LastNonOptionalParameterIndex(prjItem As VBProjectItem, Optional honorOverloadsForOptionalPragma As Boolean = False, Optional includeOptionaObjectParameters As Boolean = False) As Integer
    Get
      ' Scans from the last parameter backwards and stops at the first one that cannot be rendered
      ' as optional, so every parameter after the returned index can be. Example: (a As Long,
      ' Optional b As Date) returns 1 because b is a scalar Date, while (a As Long, Optional b As
      ' Long = 0) returns 0 when b renders ByVal.
      Dim overloadsForOptional As Boolean = MustGenerateOverloadsForOptional()
      Dim optValues As Object() = Nothing
      ' Default values registered for external methods by CreateChildSymbols, indexed by parameter
      ' position; stays Nothing when the method has none.
      prjItem.Solution.ParametersDefaultValues.TryGetValue(Me, optValues)

      For i As Integer = ParametersCount - 1 To 0 Step -1
        Dim param As VBSymbol = Parameters(i)
        ' Evaluates the parameter's type first, so that the TypeSymbol read below is filled.
        Call param.EvalAssumedTypeSymbol(prjItem)

        ' A parameter counts as optional only when it is declared Optional and its owner is not a
        ' writable non-default property with parameters.
        If Not (param.IsOptionalParameter AndAlso Not (IsNonDefaultPropertyWithParameters() AndAlso Not TestModifiers(SymbolModifiers.ReadOnly))) Then
          Return i
        End If

        If overloadsForOptional AndAlso honorOverloadsForOptionalPragma Then Continue For

        ' Scalar Date parameters and parameters that must stay ByRef cannot be optional, so they
        ' end the optional tail.
        If param.IsScalarDate Then
          Return i
        End If
        If Not param.RendersAsByVal Then
          Return i
        End If
        ' With includeOptionaObjectParameters set, a non-scalar, non-enum parameter also ends the
        ' tail when its default is not Nothing or when it has a recorded library default.
        If includeOptionaObjectParameters AndAlso Not ParseHelpers.IsScalarVB6Type(param.TypeName) AndAlso param.TypeSymbol.Kind <> SymbolKind.Enum AndAlso param.Value.ToString <> "Nothing" Then
          Return i
        End If
        If includeOptionaObjectParameters AndAlso Not ParseHelpers.IsScalarVB6Type(param.TypeName) AndAlso param.TypeSymbol.Kind <> SymbolKind.Enum AndAlso optValues IsNot Nothing AndAlso optValues(i) IsNot Nothing Then
          Return i
        End If
      Next i

      ' -1 means that every parameter, or none because there are none, may be rendered optional.
      Return -1
    End Get
  End Property

#End Region

#Region "Name and type properties"

  Public ReadOnly Property ScopeText As String
    Get
      ' The text includes a trailing space, or is empty for SymbolScope.None, so callers can
      ' prefix declarations with it directly.
      Return GetScopeText(Scope)
    End Get
  End Property

  Public ReadOnly Property FixedStringSize As String
    Get
      ' For a TypeName of "String*20" this returns "20"; any type without "*" returns an empty
      ' string, which IsFixedString treats as not fixed.
      If TypeName.IndexOf("*") >= 0 Then
        Return TypeName.Split("*"c)(1)
      Else
        Return ""
      End If
    End Get
  End Property

  Public Function HasNonzeroLBounds() As Boolean
    ' ArrayIndices holds lower and upper bounds in pairs, so even positions are lower bounds. Any
    ' lower bound that is not the literal 0 counts; for example Dim a(1 To 5) yields True. A
    ' rank-only or undeclared array has no indices and yields False.
    Dim args As VBArgument() = ArrayIndices()
    If args IsNot Nothing Then
      For i As Integer = 0 To args.Length - 1 Step 2
        If args(i).Symbol.Kind <> SymbolKind.Literal OrElse args(i).Symbol.Name <> "0" Then Return True
      Next
    End If
    Return False
  End Function

  ''' <summary>
  ''' Gets the full name of current symbol, prefixing symbols of kind enumItem with enumName and Project References with ProjectReferenceName
  ''' </summary>
  Public ReadOnly Property FullName As String
    Get
      ' Enum items are prefixed recursively with their enum's full name, and members of a project
      ' reference with the reference name. The namespace-qualified form replaces the latter only
      ' when Functions.ConvertTypeNameToNetType resolves it to a .NET type.
      Dim result As String = Me.Name
      If ParentSymbol IsNot Nothing Then
        If Me.Kind = SymbolKind.EnumItem Then
          result = ParentSymbol.FullName & "." & result
        ElseIf ParentSymbol.Kind = SymbolKind.PrjReference Then
          result = ParentSymbol.Name & "." & result
          Dim reference As VBProjectReference = TryCast(ParentSymbol.Value, VBProjectReference)
          If reference IsNot Nothing AndAlso Not String.IsNullOrEmpty(reference.NamespaceName) Then
            Dim newName As String = reference.NamespaceName & "." & Me.Name
            If Functions.ConvertTypeNameToNetType(newName, Nothing, False) IsNot Nothing Then result = newName
          End If
        End If
      End If
      Return result
    End Get
  End Property

  Public Function GetTypeFullName(prj As VBProject) As String
    Dim result As String = Me.FullName

    ' Types from another project get that project's name as a prefix, unless the full name already
    ' starts with it.
    If Not IsInProject(prj) Then
      Dim prjPrefix As String = GetProjectSymbol.Name & "."
      If Not result.StartsWith(prjPrefix) Then result = prjPrefix & result
    End If

    Return result
  End Function

  Public Function IsScalarDate() As Boolean
    ' True only for non-array symbols typed Date, either by VB6 name or by .NET type.
    If (Me.TypeName <> "Date" AndAlso Me.NetType IsNot GetType(Date)) OrElse IsArray() Then Return False
    Return True
  End Function

  Public Function IsDefaultMember(Optional checkExternal As Boolean = False) As Boolean
    ' With checkExternal, external functions are never treated as default members even when
    ' flagged Default.
    If checkExternal AndAlso IsExternal() AndAlso IsFunction() Then Return False
    Return Me.TestModifiers(SymbolModifiers.[Default])
  End Function

  ''' <summary>
  ''' Returns true for a default Property (or non-external Function) whose first parameter is required
  ''' </summary>
  Public Function IsDefaultProperty() As Boolean
    ' The required-first-parameter check reads the first child symbol, so it relies on parameters
    ' being stored before other children.
    Return If(Me.Kind = SymbolKind.Property OrElse (Me.Kind = SymbolKind.Function AndAlso Not IsExternal()),
              Me.IsDefaultMember(False) AndAlso Me.ParametersCount > 0 AndAlso Not Symbols(0).IsOptionalParameter(),
              False)
  End Function

  ''' <summary>
  ''' Returns True if the Symbol is a non-default Property with parameters
  ''' </summary>
  Public Function IsNonDefaultPropertyWithParameters() As Boolean
    If Me.Kind = SymbolKind.Property AndAlso Me.ParametersCount > 0 AndAlso Not IsDefaultMember(False) Then
      Return True
    End If
    Return False
  End Function
  Public Function IsSameSymbol(symb As VBSymbol) As Boolean
    ' Matches by reference or by name through EqualStrings, so a different symbol with the same
    ' name also counts; the assignment analysis below relies on this name match.
    If Me Is symb OrElse EqualStrings(Me.Name, symb.Name) Then
      Return True
    End If
    Return False
  End Function
#End Region

#Region "Pragmas"

  ''' <summary>
  ''' Returns the number of pragmas defined, including
  ''' the module level
  ''' </summary>
  Public ReadOnly Property PragmaCount As Integer
    Get
      ' Reads the backing field, so counting never creates a collection.
      Return If(m_Pragmas IsNot Nothing, m_Pragmas.Count, 0)
    End Get
  End Property

  ''' <summary>
  ''' Returns the VBPragmaCollection associated to the symbol.
  ''' </summary>
  Public ReadOnly Property Pragmas As VBPragmaCollection
    Get
      ' The new collection is chained to the parent's collection, which creates the parent's too,
      ' recursively up the tree.
      If m_Pragmas Is Nothing Then
        Dim parentPragmas As VBPragmaCollection = Nothing
        If ParentSymbol IsNot Nothing Then parentPragmas = ParentSymbol.Pragmas
        m_Pragmas = New VBPragmaCollection(parentPragmas)
      End If
      Return m_Pragmas
    End Get
  End Property

  ''' <summary>
  ''' Searches a pragma recursively only if the pragma is declared recursive
  ''' </summary>
  Public Function SearchPragma(name As String, ParamArray arguments As Object()) As VBPragma
    Dim symb As VBSymbol = Me
    If PragmaCount = 0 AndAlso Not VBPragmaInfo.PragmaDictionary(name.ToLower).Recurse Then Return Nothing
    Do
      If symb IsNot Nothing AndAlso symb.PragmaCount = 0 Then symb = symb.ParentSymbol
    Loop While symb IsNot Nothing AndAlso symb.PragmaCount = 0
    If symb Is Nothing Then Return Nothing
    Return symb.Pragmas.Search(name, arguments)
  End Function

  ''' <summary>
  ''' Evaluates a boolean pragma.
  ''' </summary>
  Public Function GetBooleanPragma(ByVal name As String, ByVal defaultValue As Boolean) As Boolean
    Dim pragma As VBPragma = SearchPragma(name)
    If pragma IsNot Nothing Then defaultValue = pragma.GetBooleanArgument(0)
    Return defaultValue
  End Function

  ''' <summary>
  ''' Evaluates a text pragma.
  ''' </summary>
  Public Function GetTextPragma(ByVal name As String, ByVal defaultValue As String) As String
    Dim pragma As VBPragma = SearchPragma(name)
    If pragma IsNot Nothing Then defaultValue = pragma.Arguments(0)
    Return defaultValue
  End Function

  ''' <summary>
  ''' Evaluates an enum pragma
  ''' </summary>
  Public Function GetEnumPragma(Of T)(name As String, defaultValue As T) As T
    ' The first argument is parsed into T by Functions.ParseEnum.
    Dim pragma As VBPragma = Me.SearchPragma(name)
    If pragma IsNot Nothing Then defaultValue = Functions.ParseEnum(Of T)(pragma.Arguments(0))
    Return defaultValue
  End Function

  ''' <summary>
  ''' Evaluates a boolean option
  ''' </summary>
  Public Function GetOption(optionName As String) As Boolean
    Dim pragma As VBPragma = Me.SearchPragma("setoption", optionName)
    If pragma Is Nothing Then Return False
    Return CType(pragma.Arguments(1), Boolean)
  End Function

  ''' <summary>
  ''' Evaluates a boolean C# option
  ''' </summary>
  Public Function GetCSharpOption(optionName As String) As Boolean
    Dim pragma As VBPragma = Me.SearchPragma("csharpoption", optionName)
    If pragma Is Nothing Then Return False
    Return CType(pragma.Arguments(1), Boolean)
  End Function

  ''' <summary>
  ''' Returns a collection with pragmas that change a VB6 property into something else
  ''' </summary>
  Public Function GetChangePropertyPragmas() As List(Of VBPragma)
    Dim result As New List(Of VBPragma)
    For Each pragma In Me.Pragmas
      If IsAnyOf(pragma.Name, "changeproperty") Then result.Add(pragma)
    Next
    Return result
  End Function

  ''' <summary>
  ''' Returns the text of a tag pragma with given name.
  ''' </summary>
  Public Function GetTagValue(ByVal tagName As String, Optional defaultTagValue As String = "") As String
    ' Arguments(0) is the tag name used as the search filter, and Arguments(1) is its value.
    Dim pragma As VBPragma = Me.SearchPragma("settag", tagName)
    If pragma Is Nothing Then Return defaultTagValue
    Return pragma.Arguments(1)
  End Function

  ''' <summary>
  ''' Returns a list of text of a tag pragmas with given name.
  ''' </summary>
  Public Function GetTagValues(ByVal tagName As String, ParamArray defaultValues As String()) As String()
    ' Returns Nothing, not an empty array, when the tag is undefined.
    Dim pragma As VBPragma = Me.SearchPragma("settag", tagName)
    If pragma Is Nothing Then Return Nothing
    Dim values As New List(Of String)
    ' Values start at argument 1. An empty value takes the default at the same position, and the
    ' list stops at the first empty value that has no default. Example: arguments (tag, "red", "",
    ' "blue") with defaults ("x", "y") yield red, y, blue.
    For i As Integer = 1 To pragma.Arguments.Length - 1
      Dim tagValue = pragma.Arguments(i)
      If String.IsNullOrEmpty(tagValue) Then
        If i - 1 >= defaultValues.Length Then Exit For
        tagValue = defaultValues(i - 1)
      End If
      values.Add(tagValue)
    Next
    Return values.ToArray
  End Function

  ''' <summary>
  ''' Synchronize flags AlwaysUseVB6Array and UseShiftedBox with ArrayBoundsPragma
  ''' </summary>
  Public Sub ProcessArrayBoundsPragma()
    ' Only array symbols are affected; other symbols keep their modifiers.
    If Not IsArray() Then Return
    Dim arrayBounds As ArrayBoundsOptions = GetEnumPragma(Of ArrayBoundsOptions)("arraybounds", ArrayBoundsOptions.Unchanged)
    ' ForceVB6Array always selects the VB6 array wrapper, while VB6Array does so only for arrays
    ' with a known rank and a non-zero lower bound, such as Dim a(1 To 10). Otherwise ForceZero
    ' and Shift set their own flags, and Unchanged sets none.
    Dim isUsingVB6Array As Boolean = (arrayBounds = ArrayBoundsOptions.ForceVB6Array) OrElse
                                     (arrayBounds = ArrayBoundsOptions.VB6Array AndAlso ArrayRank > 0 AndAlso HasNonzeroLBounds())
    If isUsingVB6Array Then
      SetModifiers(SymbolModifiers.UseVB6Array)
    ElseIf arrayBounds = ArrayBoundsOptions.ForceZero Then
      SetModifiers(SymbolModifiers.UseZeroLBound)
    ElseIf arrayBounds = ArrayBoundsOptions.Shift Then
      SetModifiers(SymbolModifiers.UseShiftedBounds)
    End If
  End Sub

  ''' <summary>
  ''' Consts, enum items, literals and external symbols never use dynamic typing. For variable-like
  ''' kinds, functions and properties the type must be Variant, Object, Form, MDIForm or Control.
  ''' When those checks pass, the result is True unless the csharpoption UseObject is on.
  ''' </summary>
  Public Function UsesDynamic(Optional checkType As Boolean = False) As Boolean
    ' early exit checks
    If Me.IsKindOf(SymbolKind.Const, SymbolKind.EnumItem, SymbolKind.Literal) Then Return False
    If Me.IsExternal Then Return False

    If Not checkType Then checkType = Me.IsKindOf(SymbolKind.LocalVar, SymbolKind.ClassVar, SymbolKind.Parameter, SymbolKind.TypeItem, SymbolKind.Function, SymbolKind.Property, SymbolKind.PropertyGet)
    ' type cannot be xxxx
    If checkType Then
      If Not IsAnyOf(Me.TypeName, "Variant", "Object", "Form", "MDIForm", "Control") Then Return False
    End If

    Return Not Me.GetCSharpOption("UseObject")
  End Function

  ''' <summary>
  ''' Returns True if the specified modifier bits are set in the symbol
  ''' </summary>
  Public Function TestModifiers(bits As SymbolModifiers) As Boolean
    ' All requested bits must be set, so testing two flags at once means both, not either.
    Return ((Me.Modifiers And bits) = bits)
  End Function

  ''' <summary>
  ''' Sets the specified modifier bits in the symbol
  ''' </summary>
  Public Sub SetModifiers(bits As SymbolModifiers)
    Me.Modifiers = Me.Modifiers Or bits
  End Sub

  ''' <summary>
  ''' Clears the specified modifier bits in the symbol
  ''' </summary>
  Public Sub ClearModifiers(bits As SymbolModifiers)
    Me.Modifiers = (Me.Modifiers And (Not bits))
  End Sub

  Public Function IsFunction() As Boolean
    Return (Me.Kind = SymbolKind.Function)
  End Function

  Public Function IsFunctionOrProperty() As Boolean
    Return (Me.Kind = SymbolKind.Function OrElse Me.Kind = SymbolKind.Property)
  End Function


  Public Function IsExternal() As Boolean
    Return Me.TestModifiers(SymbolModifiers.[External])
  End Function

  Public Function IsDeclare() As Boolean
    Return Me.TestModifiers(SymbolModifiers.Declare)
  End Function

  Public Function IsGlobalClass() As Boolean
    Return Me.TestModifiers(SymbolModifiers.GlobalClass)
  End Function

  Public Function IsMethod(Optional ByVal includeDeclares As Boolean = True) As Boolean
    Select Case Me.Kind
      Case SymbolKind.[Sub], SymbolKind.Function
        Return includeDeclares OrElse Not Me.IsDeclare()
      Case Else
        Return False
    End Select
  End Function

  Public Function IsMethodOrProperty() As Boolean
    Select Case Me.Kind
      Case SymbolKind.Sub, SymbolKind.Function, SymbolKind.Property
        Return True
      Case Else
        Return False
    End Select
  End Function

  Public Function IsLateBoundMethod() As Boolean
    ' Late-bound methods are recognized by a first parameter with exactly this name.
    Return ParametersCount > 0 AndAlso Parameters(0).Name = "lateboundparams§"
  End Function

#End Region

#Region "IsXxxx properties"

  Public Function IsKindOf(ParamArray symbolKinds As SymbolKind()) As Boolean
    For Each symbKind As SymbolKind In symbolKinds
      If Me.Kind = symbKind Then Return True
    Next
    Return False
  End Function


  ''' <summary>
  ''' Declare statements are Subs or Functions without a body, so they are excluded; property
  ''' procedures always count.
  ''' </summary>
  Public Function IsCodeBlock() As Boolean
    Select Case Me.Kind
      Case SymbolKind.[Sub], SymbolKind.Function
        Return Not Me.IsDeclare()
      Case SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet, SymbolKind.Property
        Return True
      Case Else
        Return False
    End Select
  End Function

  Public Function IsVariableOrParameter(Optional includeTypeItems As Boolean = False) As Boolean
    Select Case Me.Kind
      Case SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter
        Return True
      Case SymbolKind.TypeItem : Return includeTypeItems
      Case Else : Return False
    End Select
  End Function
  Public Function IsVariableOrConstant(Optional includeLiterals As Boolean = False) As Boolean
    Select Case Me.Kind
      Case SymbolKind.EnumItem, SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Const, SymbolKind.Component
        Return True
      Case SymbolKind.Literal : Return includeLiterals
      Case Else : Return False
    End Select
  End Function
  Public Function IsVariableComponentOrParameter(Optional includeTypeItems As Boolean = False) As Boolean
    Select Case Me.Kind
      Case SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Component
        Return True
      Case SymbolKind.TypeItem : Return includeTypeItems
      Case Else : Return False
    End Select
  End Function

  Public Function IsByrefParameter() As Boolean
    ' VB6 passes parameters by reference unless ByVal is given, so a parameter with neither flag
    ' counts as ByRef.
    Return Me.Kind = SymbolKind.Parameter AndAlso (Me.TestModifiers(SymbolModifiers.ByRef) OrElse Not Me.TestModifiers(SymbolModifiers.ByVal))
  End Function

  Public Function IsOptionalParameter() As Boolean
    Return Me.Kind = SymbolKind.Parameter AndAlso Me.TestModifiers(SymbolModifiers.Optional)
  End Function

  ''' <summary>
  ''' Returns True if param[index] of given methodName is defined and paramIndex is found in a pair in value argument of LateBoundMethodsPragma
  ''' </summary>
  Public Function IsLateBoundByrefParameter(methodName As String, ByVal paramIndex As Integer, Optional ByVal callingSymbol As VBSymbol = Nothing) As Boolean
    If callingSymbol Is Nothing Then callingSymbol = Me
    Dim pragma As VBPragma = callingSymbol.SearchPragma("lateboundmethods")
    If pragma IsNot Nothing AndAlso ParseHelpers.IsWordMatch(methodName, pragma.Arguments(0)) AndAlso ParseHelpers.IsWordMatch(paramIndex.ToString, pragma.Arguments(1)) AndAlso ParseHelpers.IsWordMatch(callingSymbol.Name, pragma.Arguments(2)) Then Return True
    Return False
  End Function

  Public Function MustPreserveAssignmentKind() As Boolean
    If Kind <> SymbolKind.Property Then Return False
    Dim lastParam As VBSymbol = LastParameter
    If lastParam IsNot Nothing AndAlso lastParam.NetType Is GetType(PropertyAssignmentKind) Then Return True

    Dim propertyData As VBPropertyData = GetPropertyData()
    If propertyData Is Nothing Then Return False

    If propertyData.LetSymbol Is Nothing AndAlso propertyData.SetSymbol Is Nothing Then Return False
    If propertyData.LetSymbol IsNot Nothing AndAlso propertyData.LetSymbol.LastParameter.IsScalar Then Return False
    Select Case GetEnumPragma("preservepropertyassignmentkind", ThreeValueMode.No)
      Case ThreeValueMode.No : Return False
      Case ThreeValueMode.Yes
        Return propertyData.LetSymbol IsNot Nothing AndAlso propertyData.SetSymbol IsNot Nothing
      Case ThreeValueMode.Force : Return True
      Case Else : Return False
    End Select
  End Function

  ''' <summary>
  ''' Returns true when a method ends with optional parameters and OverloadsForOptional is true.
  ''' </summary>
  Public Function MustGenerateOverloadsForOptional() As Boolean
    Dim symb As VBSymbol = Me
    ' Called on a parameter, the check runs on the method that owns it.
    If Me.Kind = SymbolKind.Parameter Then symb = Me.ParentSymbol
    If Not symb.IsMethodOrProperty Then Return False
    If Not symb.GetCSharpOption("OverloadsForOptional") Then Return False
    ' Overloads are needed only when the trailing parameter is Optional.
    If symb.ParametersCount = 0 OrElse Not symb.LastParameter.IsOptionalParameter Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Returns true when a method has implicit byref parameters and OverloadsForByval is true.
  ''' </summary>
  Public Function MustGenerateOverloadsForByval() As Boolean
    If Not IsMethodOrProperty Then Return False
    If Not GetCSharpOption("OverloadsForByval") Then Return False

    Dim symb As VBSymbol = Me
    If Me.Kind = SymbolKind.Parameter Then symb = Me.ParentSymbol
    ' The project item comes from the nearest ancestor that holds one.
    Dim prjItem As VBProjectItem = GetProjectItem(True)
    If prjItem Is Nothing Then Return False
    Dim byRefParameters As List(Of ArgumentType()) = Nothing
    If Not prjItem.Solution.MethodOverloads.TryGetValue(symb, byRefParameters) Then Return False

    ' Requires an entry in the solution's MethodOverloads, which holds argument patterns for this
    ' method. Any parameter that does not render ByVal and receives OptionalOrVariant in some
    ' recorded pattern triggers the ByVal overloads.
    For i As Integer = 0 To symb.ParametersCount - 1
      Dim param As VBSymbol = symb.Parameters(i)
      If param.RendersAsByVal Then Continue For
      For Each byRefParams In byRefParameters
        If byRefParams(i) = ArgumentType.OptionalOrVariant Then Return True
      Next
    Next
    Return False
  End Function

  Public Function CanBeReferencedViaLateBinding() As Boolean
    ' Members of standard modules are excluded. Public class variables qualify, and so do
    ' non-Declare code blocks that are public or unscoped.
    If ParentSymbol IsNot Nothing AndAlso ParentSymbol.Kind = SymbolKind.Module Then Return False
    If Kind = SymbolKind.ClassVar Then
      Return Me.Scope = SymbolScope.Public
    ElseIf Me.IsCodeBlock Then
      Return (Not Me.IsDeclare() AndAlso (Me.Scope = SymbolScope.Public OrElse Me.Scope = SymbolScope.None))
    Else
      Return False
    End If
  End Function

#End Region

#Region "Function used in code rendering"

  Public Function IsInProject(prj As VBProject) As Boolean
    ' Compares this symbol's nearest project or reference ancestor with the project's own symbol.
    Return prj.Symbol.Equals(Me.GetProjectSymbol())
  End Function

  ''' <summary>
  ''' Returns True if the VBTypeSymbol is disposable (i.e. in current implementation it 
  ''' can contain disposable members).
  ''' </summary>
  Public Function IsDisposable() As Boolean
    ' The Disposable modifier doubles as a cache: each positive branch below sets it, so later
    ' calls return here.
    If Me.TestModifiers(SymbolModifiers.Disposable) Then Return True

    ' external class that is an ADODB.Connection, an ADODB.Recordset or a disposable non-component type
    If Me.Kind = SymbolKind.Class AndAlso Me.IsExternal Then
      Dim ty As Type = TryCast(Me.Value, Type)
      If ty IsNot Nothing Then
        If IsAnyOf(ty.FullName, "ADODB.Connection", "ADODB.Recordset") Then
          Me.SetModifiers(SymbolModifiers.Disposable)
          Return True
        End If
      End If
      ' Components are excluded even when disposable, so only plain disposable library types
      ' qualify.
      If (ty IsNot Nothing AndAlso GetType(System.IDisposable).IsAssignableFrom(ty) AndAlso Not ty.IsSubclassOf(GetType(Component))) Then
        Me.SetModifiers(SymbolModifiers.Disposable)
        Return True
      End If
    End If

    If Me.Kind = SymbolKind.Class AndAlso Me.IsExternal Then
      Select Case CType(Me.Value, Type).FullName
        Case "ADODB.Connection", "ADODB.Recordset"
          Me.SetModifiers(SymbolModifiers.Disposable)
          Return True
      End Select
    End If

    ' UDT contains a reference to an object
    If Me.Kind = SymbolKind.Type AndAlso Me.GetDisposableChildren().Length > 0 Then
      Me.SetModifiers(SymbolModifiers.Disposable)
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Identical TypeSymbol references match immediately, and the Object argument kind accepts
  ''' nothing else. Otherwise scalars and Variants are interchangeable when neither side is an
  ''' array, and a Byte array and a String convert in either direction.
  ''' </summary>
  Public Function IsAssignableFrom(symb As VBSymbol, argKind As ArgumentKind) As Boolean
    ' check same type
    If Me.TypeSymbol Is symb.TypeSymbol Then Return True

    If argKind = ArgumentKind.[Object] Then Return False

    ' check scalar or variant
    If Not Me.IsArray AndAlso Not symb.IsArray Then
      If (Me.IsScalar(True) OrElse Me.IsVariant) AndAlso (symb.IsScalar(True) OrElse symb.IsVariant) Then Return True
    End If

    ' check byte(,...,) = String
    If Me.IsArray AndAlso Me.TypeName = "Byte" AndAlso Not symb.IsArray AndAlso symb.TypeName = "String" Then Return True

    ' check String = byte(,...,)
    If symb.IsArray AndAlso symb.TypeName = "Byte" AndAlso Not Me.IsArray AndAlso Me.TypeName = "String" Then Return True

    Return False
  End Function

  ''' <summary>
  ''' Returns true if the symbol is an array requiring creation of a VB6ARRAYxxx object
  ''' </summary>
  ''' <returns></returns>
  Public Function IsArrayRequiringInitialization(prjItem As VBProjectItem, includeUninitializeArrays As Boolean) As Boolean
    ' Arrays already handled by the VB6 array wrapper never need this initialization; rank-only
    ' arrays are skipped unless includeUninitializeArrays is set.
    If Not Me.IsArray() OrElse Me.TestModifiers(SymbolModifiers.UseVB6Array) Then Return False

    If Not includeUninitializeArrays AndAlso IsUnitializedArray() Then Return False
    ' Arrays of initializable UDTs, of fixed-length strings or of As New objects need each element
    ' created.
    If Me.IsUDTRequiringInitialization(prjItem, True) Then Return True
    If Me.IsFixedString Then Return True
    If Me.IsAutoInstancing Then Return True
    Return False
  End Function

  Public Function IsScalar(Optional includeOperators As Boolean = True) As Boolean
    If IsAnyOf(GetTextPragma("assumetype", TypeName), "Boolean", "Byte", "Integer", "Long", "Single", "Double", "Currency", "Date", "String") Then Return True
    If Kind = SymbolKind.Literal OrElse Kind = SymbolKind.Const Then Return True
    If Kind = SymbolKind.UnaryOperator OrElse Kind = SymbolKind.BinaryOperator Then Return includeOperators
    If IsEnumValue() Then Return True
    ' Null and Empty are recognized by name even without a type.
    If IsAnyOf(Name, "Null", "Empty") Then Return True
    Return False
  End Function

  Public Function IsEnumValue() As Boolean
    Dim isEnum As Boolean = False
    ' EnumItem kind wins first, then NetType, then the resolved TypeSymbol; a symbol with none of
    ' these is not treated as an enum.
    If Kind = SymbolKind.EnumItem Then
      isEnum = True
    ElseIf NetType IsNot Nothing Then
      isEnum = NetType.IsEnum
    ElseIf TypeSymbol IsNot Nothing Then
      isEnum = TypeSymbol.Kind = SymbolKind.Enum
    End If
    Return isEnum
  End Function

  Public Function GetEnumItemName(value As Integer, Optional acceptOredValues As Boolean = False) As String
    ' Items without an explicit value continue from the previous one, starting at 0, so A, B = 4,
    ' C gives 0, 4, 5. The first pass returns the first exact match.
    Dim current As Integer = 0
    For Each symb As VBSymbol In Me.Symbols
      Dim valueSymb As Integer = current
      If symb.Value IsNot Nothing AndAlso symb.Value.ToString.Length > 0 Then valueSymb = CInt(symb.Value)
      If valueSymb = value Then
        Return symb.Name
      End If
      current = valueSymb + 1
    Next symb

    ' For flag combinations, items whose bits are all contained in value are joined with " Or "
    ' until their union equals value. Example: Read = 1, Write = 2, Exec = 4 with value 5 gives
    ' "Read Or Exec"; a value that no union reaches returns Nothing.
    If Not acceptOredValues Then Return Nothing
    current = 0
    Dim currentValue As Integer = 0
    Dim currentCode As String = ""
    Dim orOperator As String = ""
    For Each symb As VBSymbol In Me.Symbols
      Dim valueSymb As Integer = current
      If symb.Value IsNot Nothing AndAlso symb.Value.ToString.Length > 0 Then valueSymb = CInt(symb.Value)
      If (valueSymb And value) = valueSymb Then
        currentCode &= orOperator & symb.Name
        orOperator = " Or "
        currentValue = currentValue Or valueSymb
        If currentValue = value Then Return currentCode
      End If
      current = valueSymb + 1
    Next symb
    Return Nothing
  End Function

  Public Function GetChildEventSymbol(eventName As String) As VBSymbol
    ' The indexed lookup may return a non-event child of the same name; in that case the children
    ' are scanned for an Event with that name.
    Dim eventSymb As VBSymbol = Me.Symbols(eventName)
    If eventSymb Is Nothing OrElse eventSymb.Kind = SymbolKind.Event Then Return eventSymb
    For Each symb In Me.Symbols
      If IsAnyOf(symb.Name, eventName) AndAlso symb.Kind = SymbolKind.Event Then Return symb
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Returns True if the symbol (if it is not already a type) evaluates to a UDT which contains an array 
  ''' </summary>
  Public Function IsUDTRequiringCloning(prjItem As VBProjectItem) As Boolean
    ' A non-Type symbol is first resolved to its type. Library UDTs need cloning when their type
    ' implements ICloneable. Source UDTs need it when any member is an array, a nested UDT that
    ' needs cloning, or a fixed-length string not rendered as System.String.
    Dim typeSymb As VBSymbol = Nothing
    If Me.Kind = SymbolKind.Type Then
      typeSymb = Me
    Else
      typeSymb = Me.EvalTypeSymbol(prjItem)
    End If

    If typeSymb Is Nothing OrElse typeSymb.Kind <> SymbolKind.Type Then Return False

    Dim ty As Type = TryCast(typeSymb.Value, Type)
    If ty IsNot Nothing Then
      Return GetType(ICloneable).IsAssignableFrom(ty)
    End If

    For Each typeItem As VBSymbol In typeSymb.Symbols
      If typeItem.IsArray Then Return True
      If typeItem.IsUDTRequiringCloning(prjItem) Then Return True
      If typeItem.IsFixedString AndAlso Not typeItem.TestModifiers(SymbolModifiers.UseSystemString) Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Returns True if the symbol evaluates to a UDT whose members require initialization
  ''' </summary>
  Public Function IsUDTRequiringInitialization(prjItem As VBProjectItem, Optional acceptArray As Boolean = False) As Boolean
    ' Arrays are rejected unless acceptArray is set, which IsArrayRequiringInitialization does.
    If Not acceptArray AndAlso Me.IsArray Then Return False

    Dim typeSymb As VBSymbol = Me.EvalTypeSymbol(prjItem)
    If typeSymb Is Nothing OrElse typeSymb.Kind <> SymbolKind.Type Then Return False

    Dim ty As Type = TryCast(typeSymb.Value, Type)
    If ty IsNot Nothing Then
      ' A library UDT needs initialization when it exposes a constructor that takes a single
      ' Boolean.
      Return ty.GetConstructor(New Type() {GetType(Boolean)}) IsNot Nothing
    End If

    For Each typeItem As VBSymbol In typeSymb.Symbols
      ' ArrayRank is -1 for non-arrays and 0 for arrays with no known rank, so this skips only
      ' rank-less arrays and lets scalar members reach the checks below.
      If typeItem.ArrayRank = 0 Then Continue For

      If typeItem.IsUnitializedArray Then
        ' ignore array (esp. when following a vb6struct)
        Continue For
      ElseIf typeItem.ArrayRank > 0 Then
        ' initialized array
        Return True
      ElseIf Not typeItem.FixedStringSize.Length = 0 Then
        ' fixed string
        Return True
      ElseIf typeItem.IsUDTRequiringInitialization(prjItem, False) Then
        ' embedded UDT which will be initialized
        Return True
      ElseIf typeItem.IsAutoInstancing AndAlso Not typeItem.GetBooleanPragma("autonew", False) Then
        ' embedded new object
        Return True
      ElseIf typeItem.IsVB6Variant AndAlso Not typeItem.IsArray Then
        ' embedded VB6 variant rendered as a struct
        Return True
      End If
    Next

    Return False
  End Function

  'Sets the RequiresGetPutSupport modifier on this UDT and on the UDTs embedded in it
  '(that forces the generation of a GET_ and a PUT_ method in the UDT).
  Public Sub SetTypeGetPutSupport()
    ' Non-UDT symbols are ignored.
    If Kind <> SymbolKind.Type Then Exit Sub

    ' Setting the flag before visiting the members stops infinite recursion when UDTs embed each
    ' other, and makes repeated calls return here.
    If TestModifiers(SymbolModifiers.RequiresGetPutSupport) Then Exit Sub

    SetModifiers(SymbolModifiers.RequiresGetPutSupport)
    ' explore members looking for embedded types requiring GET|PUT support
    For Each subSymbol In Symbols
      If subSymbol.TypeSymbol IsNot Nothing AndAlso subSymbol.TypeSymbol.Kind = SymbolKind.Type Then subSymbol.TypeSymbol.SetTypeGetPutSupport
    Next
  End Sub

  ''' <summary>
  ''' Returns True when the symbol has type "Variant"
  ''' </summary>
  Public Function IsVariant() As Boolean
    Return IsAnyOf(Me.TypeName, "Variant")
  End Function

  ''' <summary>
  ''' Returns True when the symbol has type "Variant" or "Object"
  ''' </summary>
  Public Function IsVariantOrObject() As Boolean
    Return IsAnyOf(Me.TypeName, "Variant", "Object")
  End Function

  ''' <summary>
  ''' Returns True when the symbol has type VB6Variant
  ''' </summary>
  Public Function IsVB6Variant() As Boolean
    If Me.NetType Is GetType(VB6Variant) Then Return True

    Dim netTypeName As String = GetNetTypeName()
    Return IsAnyOf(netTypeName, GetType(VB6Variant).Name, GetType(VB6Variant).FullName)
  End Function

  ''' <summary>
  ''' Returns True when a VB6Variant symbol is rendered as Object (optional parameters,
  ''' or parameters whose changeType pragma targets Object)
  ''' </summary>
  Public Function IsVB6VariantRenderedAsObject() As Boolean
    If Not Me.IsVB6Variant Then Return False
    ' Optional VB6Variant parameters always render as Object.
    If Me.IsOptionalParameter Then Return True
    If Me.Kind = SymbolKind.Parameter AndAlso Not Me.IsArray Then
      ' The value parameter of a Property Let or Set, that is its last parameter, keeps the
      ' VB6Variant type.
      If Me.ParentSymbol IsNot Nothing AndAlso (Me.ParentSymbol.Kind = SymbolKind.PropertyLet OrElse Me.ParentSymbol.Kind = SymbolKind.PropertySet) AndAlso
         Me.ParentSymbol.ParametersCount > 0 AndAlso Me.ParentSymbol.Parameters(Me.ParentSymbol.ParametersCount - 1) Is Me Then Return False
      Dim pragma As VBPragma = Me.GetChangeVariantToVB6VariantPragma()
      If pragma IsNot Nothing AndAlso IsAnyOf(pragma.Arguments(2), "Object") Then Return True
      Return False
    End If
    Return False
  End Function

  Public Function GetChangeVariantToVB6VariantPragma() As VBPragma
    ' The conversion to VB6Variant is not applied to C# output.
    If TranslateHelpers.UseCSharp Then Return Nothing
    Return Me.SearchPragma("changetype", "Variant", "VB6Variant")
  End Function

  ''' <summary>
  ''' Returns true all the value of this symbol is an array filled at coding time in a field
  ''' </summary>
  Public Function IsStaticArray() As Boolean
    ' True whenever Value holds a non-empty Array of any element type.
    Return IsArray() AndAlso TypeOf Value Is Array AndAlso CType(Value, Array).Length > 0
  End Function

  ''' <summary>
  ''' Checks for VBxxxx symbols declared by Evalvars when they are redefined as VB6Vars in VBA project
  ''' </summary>
  Public Function RedefinedVB6VarName() As String
    If ParentSymbol IsNot Nothing Then
      ' Only members of the VBA library, or of something nested under it, are checked against the
      ' public members of VB6Var; a match is rendered as "VB6Var.<Name>".
      If ParentSymbol.Name = "VBA" OrElse ParentSymbol.FullName.StartsWith("VBA.") Then
        Dim members() As MemberInfo = GetType(VB6Var).GetMember(Me.Name)
        If members IsNot Nothing AndAlso members.Length > 0 Then
          Return "VB6Var." & Name
        End If
      End If
    End If
    Return Nothing
  End Function

  Public Function IsVBControlExtender() As Boolean
    ' Matches either the library wrapper type or the VB6 name VBControlExtender.
    Return TypeSymbol IsNot Nothing AndAlso (TypeSymbol.NetType Is GetType(VB6VBControlExtender) OrElse TypeSymbol.Name = "VBControlExtender")
  End Function

  ''' <summary>
  ''' Returns True at least one Symbol needs to be disposed
  ''' </summary>
  Public Function RequiresVariablesCleanUp() As Boolean
    Return GetDisposableChildren().Length > 0
  End Function

#End Region

#Region "Function used in Translations"
  ''' <summary>
  ''' Returns a list of child symbols of kind Const or LocalVar, according 
  ''' to implicitDeclared arg
  ''' </summary>
  Public Function GetLocalSymbols(implicitDeclared As Boolean) As VBSymbol()
    Dim list As New List(Of VBSymbol)
    For Each param In Me.Symbols
      ' Function return variables are excluded. ImplicitlyDeclared must equal implicitDeclared, so
      ' explicit and implicit locals come from separate calls.
      If param.Kind = SymbolKind.Const OrElse (param.Kind = SymbolKind.LocalVar AndAlso Not param.TestModifiers(SymbolModifiers.ReturnVariable)) Then
        If param.TestModifiers(SymbolModifiers.ImplicitlyDeclared) = implicitDeclared Then
          list.Add(param)
        End If
      End If
    Next
    Return list.ToArray
  End Function

  ''' <summary>
  ''' Returns the child variables (ClassVar, LocalVar or TypeItem) of a disposable type
  ''' that must be disposed automatically
  ''' </summary>
  Public Function GetDisposableChildren(Optional assumeForce As Boolean = False) As VBSymbol()
    Dim prjItem As VBProjectItem = Nothing
    ' The project item is taken from this symbol or its direct parent; without one, members that
    ' have no TypeSymbol are skipped instead of resolved.
    If Me.IsProjectItem() Then
      prjItem = Me.GetProjectItem()
    ElseIf ParentSymbol.IsProjectItem() Then
      prjItem = Me.ParentSymbol.GetProjectItem()
    End If

    Dim list As New List(Of VBSymbol)()
    For Each classVar As VBSymbol In Me.Symbols
      If classVar.Kind = SymbolKind.ClassVar OrElse classVar.Kind = SymbolKind.LocalVar OrElse classVar.Kind = SymbolKind.TypeItem Then
        If classVar.TestModifiers(SymbolModifiers.ReturnVariable) Then Continue For
        ' Resolving the type here fills the member's TypeSymbol as a side effect.
        If classVar.TypeSymbol Is Nothing AndAlso prjItem IsNot Nothing Then classVar.EvalTypeSymbol(prjItem)
        If classVar.TypeSymbol Is Nothing Then Continue For
        If Not classVar.TypeSymbol.IsDisposable Then Continue For
        ' The Me variable is never disposed; static variables and return variables outlive the
        ' method and are skipped.
        If classVar.Name <> "Me" Then
          If classVar.TestModifiers(SymbolModifiers.[Static]) Then Continue For
          If classVar.TestModifiers(SymbolModifiers.ReturnVariable) Then Continue For
          ' A class variable named after the host kind, such as UserControl inside a UserControl
          ' item, is the host itself and is not disposed.
          If classVar.Kind = SymbolKind.ClassVar AndAlso IsAnyOf(classVar.Name, New String() {"UserControl", "UserDocument", "PropertyPage"}) AndAlso classVar.Name = Me.Kind.ToString Then Continue For
          If assumeForce OrElse classVar.GetEnumPragma(Of ThreeValueMode)("autodispose", ThreeValueMode.No) = ThreeValueMode.Force Then
            list.Add(classVar)
          End If
        End If
      End If
    Next
    Return list.ToArray
  End Function


  ''' <summary>
  ''' Returns True when the symbol is external and does not belong to the VB or VBA libraries
  ''' </summary>
  Public Function IsComType() As Boolean
    ' VB and VBA library members are excluded by full-name prefix, so only other external
    ' libraries count.
    Return (Me.TestModifiers(SymbolModifiers.[External]) AndAlso Not Me.FullName.StartsWith("VB.") AndAlso Not Me.FullName.StartsWith("VBA."))
  End Function


  ''' <summary>
  ''' Returns true when value is a VBProjectItem
  ''' </summary>
  Public Function IsProjectItem() As Boolean
    Return TypeOf Me.Value Is VBProjectItem
  End Function

  ''' <summary>
  ''' Returns true when symbol.Kind is bound to given list of SymbolKinds
  ''' </summary>
  Public Function TestKind(ParamArray arrKinds As SymbolKind()) As Boolean
    ' Same test as IsKindOf, implemented with Array.IndexOf.
    Return Array.IndexOf(arrKinds, Me.Kind) >= 0
  End Function

  ''' <summary>
  ''' Returns True when symbol is a Class equivalent Class, Module, Form, UserControl etc.
  ''' </summary>
  Public Function IsClass() As Boolean
    Select Case Me.Kind
      ' Enums, UDTs and primitive types count too, so this accepts any type-like symbol, not only
      ' classes.
      Case SymbolKind.Enum, SymbolKind.Type, SymbolKind.Class, SymbolKind.Form, SymbolKind.UserControl, SymbolKind.DataEnvironment, SymbolKind.PrimitiveType
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Returns True when the symbol (or its typeSymbol if typeName is empty) 
  ''' is of type stdole.StdFont or stdole.IFont
  ''' </summary>
  Public Function IsGdiFont(Optional isTypeSymbol As Boolean = False) As Boolean
    ' With isTypeSymbol, the symbol itself is the type to test; either its full name or its
    ' TypeName may carry the stdole name.
    Dim typeSymb As VBSymbol = IIF(isTypeSymbol, Me, Me.TypeSymbol)
    If typeSymb IsNot Nothing AndAlso (IsAnyOf(typeSymb.FullName, "stdole.StdFont", "stdole.Font", "stdole.IFontDisp", "stdole.IFont") OrElse
      IsAnyOf(typeSymb.TypeName, "stdole.StdFont", "stdole.Font", "stdole.IFontDisp", "stdole.IFont")) Then
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Returns True when the symbol (or its typeSymbol if typeName is empty) 
  ''' is of type stdole.StdPicture or stdole.IPicture
  ''' </summary>
  Public Function IsStdPicture(Optional includeIcons As Boolean = False) As Boolean
    If TypeSymbol IsNot Nothing Then
      ' Icon is accepted only when includeIcons is set and the type's full name is exactly "Icon".
      If IsPictureTypeName(TypeSymbol.FullName) OrElse IsPictureTypeName(TypeSymbol.TypeName) OrElse (includeIcons AndAlso TypeSymbol.FullName = "Icon") Then
        Return True
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Returns True when the symbol has the Array modifier
  ''' </summary>
  Public Function IsArray() As Boolean
    Return Me.TestModifiers(SymbolModifiers.Array)
  End Function

  ''' <summary>
  ''' Returns True when the symbol's type is a collection
  ''' </summary>
  Public Function IsCollection() As Boolean
    If NetType IsNot Nothing Then
      ' A .NET type qualifies when it is enumerable but neither String nor an array. A source
      ' class qualifies when it declares a NewEnum member. Otherwise the known collection type
      ' names are matched.
      Return NetType IsNot GetType(String) AndAlso Not NetType.IsArray AndAlso GetType(Collections.IEnumerable).IsAssignableFrom(NetType)
    ElseIf TypeSymbol IsNot Nothing AndAlso TypeSymbol.IsProjectItem AndAlso TypeSymbol.GetProjectItem().NewEnumMember.Length > 0 Then
      Return True
    Else
      Return IsAnyOf(TypeName, "Collection", "VBA.Collection", "Dictionary", "Scripting.Dictionary")
    End If
  End Function

  ''' <summary>
  ''' Returns True when the symbol is public. When no scope is given,
  ''' module-level Consts and ClassVars are considered private.
  ''' </summary>
  Public Function IsPublic() As Boolean
    ' Explicit scopes decide directly. With None, module-level constants and class variables
    ' default to private, and everything else to public.
    Select Case Me.Scope
      Case SymbolScope.Public : Return True
      Case SymbolScope.Friend, SymbolScope.Private : Return False
    End Select
    If Me.Kind = SymbolKind.Const AndAlso Me.ParentSymbol IsNot Nothing AndAlso Not Me.ParentSymbol.IsCodeBlock Then Return False
    If Me.Kind = SymbolKind.ClassVar Then Return False
    Return True
  End Function

  Public Function CanBeAccessedFromOutside() As Boolean
    ' Public members of public classes, user controls, user documents or property pages are
    ' reachable from outside only when the project is not an EXE.
    If Me.IsPublic AndAlso Me.IsKindOf(SymbolKind.ClassVar, SymbolKind.Sub, SymbolKind.Function,
                                         SymbolKind.Property, SymbolKind.PropertyGet,
                                         SymbolKind.PropertyLet, SymbolKind.PropertySet) Then
      Dim pSymb As VBSymbol = Me.ParentSymbol
      If pSymb.IsPublic AndAlso pSymb.IsKindOf(SymbolKind.Class, SymbolKind.UserControl, SymbolKind.UserDocument, SymbolKind.PropertyPage) Then
        Dim project As VBProject = pSymb.GetProjectItem().Project
        If project.Kind <> ProjectKind.Exe Then
          Return True
        End If
      End If
    End If
    Return False
  End Function

  Public Function IsFixedString() As Boolean
    ' A fixed-length string rendered as System.String through UseSystemString is not treated as
    ' fixed.
    Return Me.FixedStringSize.Length > 0 AndAlso Not Me.TestModifiers(SymbolModifiers.UseSystemString)
  End Function

  ''' <summary>
  ''' Returns true when the symbol is declared As New
  ''' </summary>
  Public Function IsAutoInstancing() As Boolean
    Return TestModifiers(SymbolModifiers.AsNew)
  End Function

  Public Function IsDataControl() As Boolean
    Return IsAnyOf(Name, "Data", "MSRDC") OrElse IsAnyOf(FullName, "VB.Data", "MSRDC.MSRDC")
  End Function

#End Region

#Region "Array key properties or methods"

  Public Function IsArrayWithUnknownRank() As Boolean
    Dim rank As Array = TryCast(Value, Array)
    ' True for arrays whose Value is Nothing or an empty Array, meaning they have neither bounds
    ' nor a stored rank.
    Return IsArray() AndAlso (Value Is Nothing OrElse (TypeOf Value Is Array AndAlso CType(Value, Array).Length = 0))
  End Function

  Public Function ArrayRank() As Integer
    ' Returns -1 for non-arrays, the stored Integer for rank-only arrays, and half the bound count
    ' otherwise. For example, bounds (0 To 9, 1 To 5) store four entries and give rank 2. An array
    ' with no Value gives 0.
    If Not IsArray() Then Return -1
    If IsUnitializedArray() Then Return CInt(Value)
    Dim rank As Array = TryCast(Value, Array)
    Return If(rank Is Nothing, 0, rank.Length \ 2)
  End Function

  Public Sub SetArrayRank(value As Integer)
    ' Only arrays whose rank is still unknown (0) are updated, so an existing rank is never
    ' overwritten and non-arrays (-1) are ignored.
    If Me.ArrayRank() <> 0 Then Exit Sub
    ' check [arrayRank] pragma
    Dim rank As Integer = GetArrayRankPragma(0)
    If rank <> 0 Then value = rank
    If value > 0 Then
      ' Storing an Integer turns the symbol into a rank-only array for IsUnitializedArray.
      Me.Value = value
      ' A function's return variable shares its rank with the function symbol itself.
      If Me.TestModifiers(SymbolModifiers.ReturnVariable) Then Me.ParentSymbol.SetArrayRank(value)
    End If
  End Sub

  ''' <summary>
  ''' Gets the value of [arrayRank] pragma or defValue if not found.
  ''' </summary>
  Public Function GetArrayRankPragma(Optional defValue As Integer = -1) As Integer
    Dim pragma As VBPragma = Me.Pragmas.Search("arrayrank")
    If pragma IsNot Nothing Then Return CInt(pragma.Arguments(0))
    If defValue < 0 Then defValue = ArrayRank()
    Return defValue
  End Function

  ''' <summary>
  ''' Gets the value of [fixParamArray] pragma or defValue if not found.
  ''' </summary>
  Public Function GetFixParamArrayPragma(Optional defValue As Integer = 0) As Integer
    Dim pragma As VBPragma = Me.Pragmas.Search("fixparamarray")
    If pragma IsNot Nothing Then Return CInt(pragma.Arguments(0))
    Return defValue
  End Function

  Public Function RequiresDefaultMemberSupport(Optional defValue As Boolean = False) As Boolean
    If Not IsExternal Then
      If Me.IsVariant Then
        If Me.IsKindOf(SymbolKind.LocalVar, SymbolKind.ClassVar) AndAlso Not Me.TestModifiers(SymbolModifiers.HasCallbackParameters) Then Return False
      End If
    End If
    Return Me.GetBooleanPragma("defaultmembersupport", defValue)
  End Function

  Public Function CannotContainObjectReferences() As Boolean
    ' The Value property of a DAO or ADODB Field is treated as holding data only, never object
    ' references.
    If Me.Name = "Value" AndAlso Me.ParentSymbol IsNot Nothing AndAlso Me.ParentSymbol.Name = "Field" AndAlso Me.ParentSymbol.ParentSymbol IsNot Nothing Then
      If IsAnyOf(Me.ParentSymbol.ParentSymbol.Name, "DAO", "ADODB") Then Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Returns True if the symbol is an array whose Value holds only its rank.
  ''' </summary>
  Public Function IsUnitializedArray() As Boolean
    ' Rank-only arrays store just the rank as an Integer in Value, without bounds.
    Return IsArray() AndAlso TypeOf Me.Value Is Integer
  End Function

  ''' <summary>
  ''' If the symbol owns a scalar array, returns the indices; returns nothing otherwise.
  ''' </summary>
  Public Function ArrayIndices() As VBArgument()
    Return TryCast(Me.Value, VBArgument())
  End Function

  Public Function IsObject() As Boolean
    ' Without a resolved type, the decision rests on TypeName. With one, classes, forms, user
    ' controls and data environments are objects, while primitive types are objects only when
    ' named Object, Variant, Form, MDIForm or Control.
    If TypeSymbol Is Nothing Then Return IsAnyOf(Me.TypeName, "object", "variant", "form", "mdiform", "control")
    Select Case TypeSymbol.Kind
      Case SymbolKind.PrimitiveType : Return IsAnyOf(Me.TypeSymbol.Name, "object", "variant", "form", "mdiform", "control")
      Case SymbolKind.Class, SymbolKind.Form, SymbolKind.UserControl, SymbolKind.DataEnvironment : Return True
      Case Else : Return False
    End Select
  End Function

  Public Function IsControlArray() As Boolean
    Return IsArray() AndAlso Kind = SymbolKind.Component
  End Function

  ''' <summary>
  ''' Kinds that receive a TypeName from their declaration; the constructor uses this to decide
  ''' whether to derive a type from the name.
  ''' </summary>
  Public Function IsTypeRequired() As Boolean
    Select Case Me.Kind
      Case SymbolKind.Function, SymbolKind.PropertyGet, SymbolKind.TypeItem, SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Const, SymbolKind.Component
        Return True
      Case Else : Return False
    End Select
  End Function

#End Region

  ''' <summary>
  ''' Broader than IsTypeRequired because it also includes Property, EnumItem and Literal; it
  ''' decides whether EvalTypeSymbol tries to resolve a type at all.
  ''' </summary>
  Public Function HasType() As Boolean
    Select Case Me.Kind
      Case SymbolKind.Function, SymbolKind.Property, SymbolKind.EnumItem, SymbolKind.TypeItem, SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Const, SymbolKind.Literal, SymbolKind.Component
        Return True
      Case SymbolKind.PropertyGet
        Return True
      Case Else
        Return False
    End Select
  End Function


  Public Function GetProjectSymbol() As VBSymbol
    ' Stops at the nearest Project or PrjReference ancestor, this symbol included, so members of
    ' referenced libraries report the reference symbol.
    Dim symb As VBSymbol = Me
    Do While symb IsNot Nothing
      If symb.Kind = SymbolKind.Project Then Return symb
      If symb.Kind = SymbolKind.PrjReference Then Return symb
      symb = symb.ParentSymbol
    Loop
    Return Nothing
  End Function

  Public Function GetProjectItem(Optional useParent As Boolean = False) As VBProjectItem
    ' Without useParent, only this symbol's own Value is tested; with it, the nearest ancestor
    ' holding a VBProjectItem is used.
    Dim symb As VBSymbol = Me
    If useParent Then
      symb = symb.GetProjectItemSymbol
      If symb Is Nothing Then Return Nothing
    End If
    Return TryCast(symb.Value, VBProjectItem)
  End Function

  Public Function GetProjectItemSymbol() As VBSymbol
    Dim symb As VBSymbol = Me
    Do While symb IsNot Nothing AndAlso Not symb.IsProjectItem
      symb = symb.ParentSymbol
    Loop
    Return symb
  End Function

  ''' <summary>
  ''' Returns the TypeSymbol of a generic symbol after evaluating typeName
  ''' </summary>
  Public Function EvalTypeSymbol(prjItem As VBProjectItem) As VBSymbol
    ' Returns the cached TypeSymbol, or Nothing for kinds without a type. A missing TypeName is
    ' first derived from NetType and then looked up in the project item, which assumes that all
    ' project symbols are registered there.
    If TypeSymbol IsNot Nothing OrElse Not HasType() Then Return TypeSymbol

    If TypeName.Length = 0 AndAlso NetType IsNot Nothing Then TypeName = TranslateHelpers.TranslateNetType(NetType, prjItem)
    If TypeName.Length = 0 AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
    ' assumes that all symbols in all project items are saved at least in VB6Project definitions
    TypeSymbol = prjItem.FindTypeSymbol(TypeName, Nothing)

    ' create an anonimous symbol only when converting to c#
    If TypeSymbol Is Nothing AndAlso NetType IsNot Nothing AndAlso TranslateHelpers.UseCSharp Then
      ' For C#, a library type not yet known is registered as a new Class or Enum symbol in the
      ' project's PublicTypesInLibraries and then looked up again.
      Dim symbKind As SymbolKind = IIF(NetType.IsEnum, SymbolKind.Enum, SymbolKind.Class)
      Dim newTypeSymbol As New VBSymbol(NetType.FullName, symbKind, Nothing, NetType)
      newTypeSymbol.Value = NetType
      prjItem.Project.PublicTypesInLibraries.Add(newTypeSymbol)
      TypeSymbol = prjItem.FindTypeSymbol(TypeName, Nothing)
    End If

    If TypeSymbol Is Nothing Then
      If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
      ' Unresolvable types fall back to Object, so after this fallback TypeSymbol is Nothing only
      ' if Object itself cannot be found.
      TypeSymbol = prjItem.FindTypeSymbol("Object", Nothing)
    End If

    Return TypeSymbol
  End Function

  Public Function EvalAssumedTypeSymbol(prjItem As VBProjectItem) As VBSymbol
    ' Unlike EvalTypeSymbol, the assumetype result is only returned; the stored TypeSymbol keeps
    ' the declared type.
    Dim result As VBSymbol = Me.EvalTypeSymbol(prjItem)
    Dim assumeTypeName As String = GetTextPragma("assumetype", "")
    If assumeTypeName.Length > 0 Then
      Dim assumeTypeSymbol As VBSymbol = prjItem.FindTypeSymbol(assumeTypeName, Nothing)
      If assumeTypeSymbol IsNot Nothing Then result = assumeTypeSymbol
    End If
    Return result
  End Function

#Region "Type resolution"
  ''' <summary>
  ''' Returns the inferred type name converted to C# syntax
  ''' </summary>
  Public Function EvalInferredTypeNameCS(prjItem As VBProjectItem, Optional typeName As String = Nothing) As String
    ' An incoming C# type name is converted to VB.NET syntax first so the shared inference can
    ' compare it, and the result is converted back to C#.
    Dim vbTypeName As String = typeName
    If Not String.IsNullOrEmpty(vbTypeName) Then
      vbTypeName = TranslateHelpers.ConvertTypeNameToVBNetTypeName(TranslateHelpersCS.ConvertCSharpTypenameToVBNET(vbTypeName, False))
    End If
    Dim ret As String = EvalInferredTypeName(prjItem, vbTypeName)
    Return TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(ret, prjItem)
  End Function

  ''' <summary>
  ''' Returns True when a member access on this symbol must be rendered as a late-bound invocation
  ''' </summary>
  Public Function RequiresInvokeMethod(prjItem As VBProjectItem, context As VBSymbol) As Boolean
    Dim result As Boolean = False
    Dim symb As VBSymbol = Me
    ' Inside a With block, the With placeholder is replaced by the rightmost operand of the
    ' innermost With expression.
    If Kind = SymbolKind.WithOperator Then
      symb = prjItem.WithStack.Peek().GetRightmostOperand().Symbol
    End If
    If symb.SupportsLateBinding() Then
      ' Late binding is needed when the type supports it, the inferred type is still Variant or
      ' Object, and dynamic is not used instead.
      If IsAnyOf(symb.EvalInferredTypeName(prjItem, Nothing), "Variant", "Object") AndAlso Not UsesDynamic(False) Then
        result = True
      End If
    End If
    Return result
  End Function

  ''' <summary>
  ''' Returns True when the translate attribute of the external method suppresses type conversion for this parameter
  ''' </summary>
  Public Function SuppressTypeConversion() As Boolean
    ' Only parameters of external methods qualify. The attribute lists the suppressed positions as
    ' comma-separated zero-based indices, so "0,2" covers the first and the third parameter.
    If Kind = SymbolKind.Parameter AndAlso IsExternal() Then
      Dim methodSymb As VBSymbol = ParentSymbol
      If methodSymb IsNot Nothing Then
        Dim attr As VB6TranslateAttribute = TryCast(methodSymb.Value, VB6TranslateAttribute)
        If attr IsNot Nothing AndAlso attr.SuppressTypeConversion IsNot Nothing Then
          Dim index As Integer = methodSymb.Parameters.IndexOf(Me)
          If index >= 0 Then
            If Array.IndexOf(attr.SuppressTypeConversion.Split(","c), index.ToString()) >= 0 Then Return True
          End If
        End If
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Returns the C# type name of the symbol
  ''' </summary>
  Public Function GetTypeNameCS(currentPrj As VBProject, Optional typeName As String = "", Optional arg As VBArgument = Nothing) As String
    ' Without an explicit name, the type symbol's NetName is used, converted to C# for primitive
    ' types; this requires TypeSymbol to be resolved.
    If String.IsNullOrEmpty(typeName) Then
      typeName = TypeSymbol.NetName
      If TypeSymbol.Kind = SymbolKind.PrimitiveType Then typeName = TranslateHelpersCS.ConvertVB6ToCSharpTypeNameCS(typeName, Nothing)
    End If

    If NetType IsNot Nothing Then
      ' External enums from other assemblies are written with their full .NET name.
      If IsExternal() AndAlso NetType.IsEnum AndAlso NetType.Assembly IsNot Me.GetType().Assembly Then typeName = NetType.FullName
    ElseIf TypeSymbol.Kind <> SymbolKind.PrimitiveType Then
      ' Types from another source project are qualified with that project's NetName. VB, VBA,
      ' VBRUN and stdole types are left unqualified, and so are external types whose full name
      ' already starts with the project name.
      If Not StartsWithAnyOf(TypeSymbol.FullName, "VB.", "VBA.", "VBRUN.", "stdole.") AndAlso TypeSymbol.GetProjectSymbol() IsNot currentPrj.Symbol Then
        Dim prjName As String = TypeSymbol.GetProjectSymbol().NetName
        If Not (TypeSymbol.IsExternal() AndAlso TypeSymbol.FullName.StartsWith(prjName & ".")) Then
          typeName = OutputCode.FormatCode("§0.§1", prjName, TypeSymbol.FullName)
        End If
      End If
    End If

    If IsArray() Then
      ' When no indexing argument is given, array parentheses become C# brackets and the missing
      ' rank commas are added, so rank 3 yields "[,,]".
      If arg Is Nothing OrElse arg.Operands.Count = 0 Then
        typeName = typeName.Replace("(", "[").Replace(")", "]")
        If Not typeName.EndsWith("]") Then
          typeName &= OutputCode.FormatCode("[§0]", New String(","c, Math.Max(ArrayRank() - 1, 0)))
        End If
      End If
    End If
    typeName = TranslateHelpersCS.FixEnumNameInLibrary(typeName)
    Return typeName
  End Function

  ''' <summary>
  ''' Returns the simple Me.TypeName or upgrades TypeName on the base of the use that  
  ''' each symbol does of this symbol
  ''' </summary>
  Public Function EvalInferredTypeName(prjItem As VBProjectItem, Optional typeName As String = Nothing) As String
    ' Recorded before inference, because the call below may add this symbol to InferredTypes.
    Dim inferReady As Boolean = prjItem.InferredTypes.ContainsKey(Me)

    If TranslateHelpers.UseCSharp Then
      ' For C#, scalar VB6 types and enums are returned without inference, and for an enum a
      ' passed typeName takes precedence. OLE_COLOR maps straight to System.Drawing.Color.
      If Me.TypeSymbol IsNot Nothing AndAlso (ParseHelpers.IsScalarVB6Type(Me.TypeSymbol.Name) OrElse Me.TypeSymbol.Kind = SymbolKind.Enum) Then
        If ParseHelpers.IsScalarVB6Type(Me.TypeSymbol.Name) OrElse typeName Is Nothing Then
          Return Me.TypeSymbol.Name
        Else
          Return typeName
        End If
      End If
      If Me.TypeSymbol IsNot Nothing AndAlso EqualStrings(Me.TypeSymbol.FullName, "stdole.OLE_COLOR") Then
        Return "System.Drawing.Color"
      End If
    End If

    Dim ret As String = EvalInferredTypeName(prjItem, typeName, Nothing)
    ' A newly inferred type replaces TypeSymbol, but only on the first inference for this symbol.
    If typeName <> ret AndAlso Not inferReady Then
      ret = TranslateHelpers.TranslateNetTypeName(ret)
      Dim typeSymb = prjItem.FindTypeSymbol(ret, Nothing)
      If typeSymb IsNot Nothing Then Me.TypeSymbol = typeSymb
    End If

    ' Classes from another project are qualified with that project's name and converted to .NET
    ' syntax.
    If typeName <> ret AndAlso Me.TypeSymbol IsNot Nothing AndAlso Not IsAnyOf(Me.TypeSymbol.Name, "Variant", "Object", "Control", "Form", "MDIForm") AndAlso Me.TypeSymbol.Kind = SymbolKind.Class AndAlso Me.TypeSymbol.GetProjectSymbol IsNot Nothing AndAlso Me.TypeSymbol.GetProjectSymbol IsNot Me.GetProjectSymbol Then
      ret = OutputCode.FormatCode("§0.§1", Me.TypeSymbol.GetProjectSymbol.Name, Me.TypeSymbol.Name)
      ret = TranslateHelpers.ConvertTypeNameToNetTypeName(ret)
    End If

    Return ret
  End Function

  Friend Function EvalInferredTypeName(prjItem As VBProjectItem, typeName As String, pendingSymbols As Stack(Of VBSymbol), Optional mustBeScalar As Boolean = False) As String
    ' avoids inferring types in arrays and optional parameters
    If typeName IsNot Nothing Then
      ' A caller-supplied name is kept as is for arrays and optional parameters.
      If Me.IsArray Then
        Return typeName
      ElseIf Me.Kind = SymbolKind.Parameter AndAlso Me.IsOptionalParameter Then
        Return typeName
      End If
    End If

    Dim prevTypeName As String = Nothing
    ' Earlier results are reused from the project item's cache.
    If prjItem.InferredTypes.TryGetValue(Me, prevTypeName) Then Return prevTypeName

    ' eval current typename
    If typeName Is Nothing Then
      Me.EvalAssumedTypeSymbol(prjItem)
      typeName = Me.GetNetTypeName()
      If IsAnyOf(typeName, "[Variant]") Then typeName = "Variant"
      ' Arrays get parentheses with rank commas unless a scalar is requested, so a rank-2 Long
      ' array gives "Long(,)"; Variant arrays become Object arrays.
      If Me.IsArray() AndAlso Not mustBeScalar Then
        If Not typeName.EndsWith(")") Then typeName &= "(" & StrDup(Math.Max(Me.ArrayRank - 1, 0), ",") & ")"
        typeName = Regex.Replace(typeName, "^Variant\(", "Object(")
      End If
    End If
    ' check if the typename must be inferred
    If Not IsAnyOf(typeName, "Variant", "Object", "System.Object") Then
      ' Only Variant and Object types are candidates for inference; any other type name is final.
      Return typeName
    End If
    If Me.IsFunctionOrProperty() Then
      ' Functions and properties take the type inferred for their return variable.
      Dim retSymb As VBSymbol = Me.GetReturnSymbol()
      If retSymb IsNot Nothing Then
        typeName = retSymb.EvalInferredTypeName(prjItem, typeName, pendingSymbols)
      End If
      Return typeName
    End If
    ' avoids inferring typeName in case of property parameters
    If Me.Kind = SymbolKind.Parameter Then
      ' The value parameter of a Property Let or Set takes the type inferred for the property
      ' itself.
      If Me.ParentSymbol.IsKindOf(SymbolKind.PropertyLet, SymbolKind.PropertySet) AndAlso Me.ParentSymbol.LastParameter Is Me Then
        Return prjItem.Properties(Me.ParentSymbol.Name).Symbol.EvalInferredTypeName(prjItem, typeName, pendingSymbols)
      End If
    End If

    ' Only variables and parameters that some code references are inferred.
    If Not Me.IsVariableOrParameter(False) Then Return typeName
    If Me.ReferencingSymbols Is Nothing OrElse Me.ReferencingSymbols.Count = 0 Then Return typeName

    Dim inferType As ThreeValueMode = Me.GetEnumPragma("infertype", ThreeValueMode.No)
    If inferType = ThreeValueMode.No Then Return typeName
    If inferType = ThreeValueMode.Yes AndAlso Not Me.TestModifiers(SymbolModifiers.MissingAs) AndAlso Not Me.TestModifiers(SymbolModifiers.ImplicitlyDeclared) Then Return typeName

    If Me.Kind = SymbolKind.Parameter AndAlso Not CType(Me.Pragmas.Search("infertype").Arguments(1), Boolean) Then Return typeName

    ' avoids inferring typeName for ClassVars in class libraries
    If Kind = SymbolKind.ClassVar AndAlso IsPublic() AndAlso ParentSymbol.Kind = SymbolKind.Class AndAlso ParentSymbol.IsPublic Then
      Dim prj As VBProject = TryCast(GetProjectSymbol.Value, VBProject)
      ' Public members of public classes in projects rendered as DLLs keep their declared type.
      If prj IsNot Nothing AndAlso prj.RenderAsDll Then Return typeName
    End If

    ' avoids infinite recurse on recursive symbol references
    If pendingSymbols Is Nothing Then
      ' The stack holds symbols whose inference is in progress; meeting this symbol again returns
      ' the current name instead of recursing.
      pendingSymbols = New Stack(Of VBSymbol)()
    ElseIf pendingSymbols.Contains(Me) Then
      Return typeName
    End If

    ' begins to compose the promotion
    typeName = "Variant"
    ' Inference starts from Variant and is promoted by the statements of each referencing method;
    ' an empty result means inference was abandoned.
    For Each referencedSymb As VBSymbol In ReferencingSymbols
      typeName = EvalInferredTypeName(referencedSymb, typeName, pendingSymbols)
      If typeName = "" Then Exit For
    Next
    ' Results are cached unless this is a nested call still yielding Variant or Object, because
    ' such a result may depend on a symbol that is still being inferred. Variant and empty results
    ' are stored as Object.
    If Not (pendingSymbols.Count <> 0 AndAlso IsAnyOf(typeName, "Variant", "Object")) Then
      If IsAnyOf(typeName, "Variant", "") Then typeName = "Object"
      prjItem.InferredTypes.Add(Me, typeName)
    End If

    ' reformat result to be more readable
    If Not ParseHelpers.IsScalarVB6Type(typeName) AndAlso Not IsAnyOf(typeName, "Short", "Decimal") Then typeName = TranslateHelpers.ConvertTypeNameToNetTypeName(typeName)
    ' Strips the seven-character "System." prefix from primitive names, so "System.String" becomes
    ' "String".
    If Regex.IsMatch(typeName, "^System\.(Boolean|Byte|Integer|Long|Single|Double|Decimal|String|Date|Object)$", RegexOptions.IgnoreCase) Then typeName = typeName.Substring(7)
    Return typeName
  End Function

  Private Function EvalInferredTypeName(methodSymbol As VBSymbol, typeName As String, pendingSymbols As Stack(Of VBSymbol)) As String
    ' Scans the statements of one referencing method and promotes typeName through
    ' TranslateHelpers.PromoteTypeName for each recognized use of this symbol; the project item
    ' comes from the method's ancestors.
    Dim itemSymb As VBSymbol = methodSymbol.GetProjectItemSymbol
    If itemSymb Is Nothing Then Return typeName
    Dim prjItem As VBProjectItem = itemSymb.GetProjectItem
    If prjItem Is Nothing Then Return typeName

    Dim procInfo As VBProcedure = prjItem.GetProcInfo(methodSymbol)

    ' regexes used to analyze statements referencing this symbol
    Dim regexIdentifier As New Regex("\b" & Name & "\b", RegexOptions.IgnoreCase)
    ' Matches a plain assignment at the start of a statement; it is used when the statement was
    ' not parsed into two arguments.
    Dim regexIdentifierWithEqual As New Regex("^[ \t]*" & Name & "\s*=", RegexOptions.IgnoreCase)
    ' Matches uses that imply an object: member access or indexing, an Is comparison, or a call to
    ' IsObject, IsNothing, TypeName or VarType.
    Dim regexExpressionDependant As Regex = New Regex(OutputCode.FormatCode("(\b§0[.(]|\b§0\s+Is\s+|(IsObject|IsNothing|TypeName|VarType)\(§0\))", Name), RegexOptions.IgnoreCase)

    Dim argCount As Integer, i As Integer
    Dim stat As VBStatement
    Dim arg As VBArgument
    Dim j As Integer

    ' search all statements in current method, skipping all statements 
    ' before method signature and all after method's end statement
    For i = procInfo.StatIndex + 1 To prjItem.Statements.Count - 1
      ' Scanning starts after the procedure's declaration and ends at its End statement;
      ' statements that do not contain the name as a whole word are skipped.
      stat = prjItem.Statements(i)
      If IsAnyOf(stat.Keyword, "end sub", "end function", "end property") Then Exit For
      If Not regexIdentifier.IsMatch(stat.CodeText) Then Continue For

      ' infer from statement usage
      argCount = 0 : If stat.HasArguments Then argCount = stat.Arguments.Count
      Select Case stat.Keyword
        Case "let", "let§", "set"
          If argCount >= 2 Then
            ' Only assignments whose target's rightmost operand is this symbol promote the type.
            ' The symbol is pushed first so that the right-hand expression cannot recurse back
            ' into it.
            If stat.Arguments(0).GetRightmostOperand().Symbol Is Me Then
              pendingSymbols.Push(Me)
              typeName = TranslateHelpers.PromoteTypeName(typeName, stat.Arguments(1).GetTypeName(prjItem, pendingSymbols), False, methodSymbol)
              pendingSymbols.Pop()
              ' Set implies an object, so a Variant or scalar result becomes Object.
              If stat.Keyword = "set" Then
                If typeName = "Variant" OrElse ParseHelpers.IsScalarVB6Type(typeName) Then typeName = "Object"
              End If
            End If
          ElseIf regexIdentifierWithEqual.IsMatch(stat.CodeText) Then
            ' assume pattern [redim|dim] xxx(0 to 99)\nxxx = ..., does not infer the type
            Return ""
          End If
        Case "lset", "rset"
          If argCount >= 2 Then
            If stat.Arguments(0).GetRightmostOperand().Symbol Is Me Then
              ' LSet and RSet work on strings, so the target is String.
              Return "String"
            End If
          ElseIf regexIdentifierWithEqual.IsMatch(stat.CodeText) Then
            ' assume pattern [redim|dim] xxx(0 to 99)\nxxx = ..., does not infer the type
            Return ""
          End If
        Case "for"
          ' A loop counter is promoted with the start, end and optional step expressions.
          If argCount >= 3 AndAlso stat.Arguments(0).Symbol Is Me Then
            pendingSymbols.Push(Me)
            typeName = TranslateHelpers.PromoteTypeName(typeName, stat.Arguments(1).GetTypeName(prjItem, pendingSymbols), True, Nothing)
            typeName = TranslateHelpers.PromoteTypeName(typeName, stat.Arguments(2).GetTypeName(prjItem, pendingSymbols), True, Nothing)
            If stat.Arguments.Count = 4 Then _
              typeName = TranslateHelpers.PromoteTypeName(typeName, stat.Arguments(3).GetTypeName(prjItem, pendingSymbols), True, Nothing)
            pendingSymbols.Pop()
          End If
        Case "error"
          ' The argument of Error promotes to Integer.
          If argCount >= 1 AndAlso stat.Arguments(0).Symbol Is Me Then typeName = TranslateHelpers.PromoteTypeName(typeName, "Integer", False, Nothing)
        Case "name"
          ' Either name in a Name statement promotes to String.
          If argCount >= 2 AndAlso (stat.Arguments(0).Symbol Is Me OrElse stat.Arguments(1).Symbol Is Me) Then typeName = TranslateHelpers.PromoteTypeName(typeName, "String", False, Nothing)
        Case "open"
          ' Open needs at least six parsed arguments; the first promotes to String and the fifth
          ' to Short.
          If argCount >= 6 Then
            If stat.Arguments(0).Symbol Is Me Then
              typeName = TranslateHelpers.PromoteTypeName(typeName, "String", False, Nothing)
            ElseIf stat.Arguments(4).Symbol Is Me Then
              typeName = TranslateHelpers.PromoteTypeName(typeName, "Short", False, Nothing)
            End If
          End If
        Case "close", "width"
          If argCount >= 1 Then
            ' Any argument of Close or Width promotes to Short.
            For Each arg In stat.Arguments
              If arg.Symbol Is Me Then typeName = TranslateHelpers.PromoteTypeName(typeName, "Short", False, Nothing)
            Next
          End If
        Case "lock", "unlock"
          For j = 0 To argCount - 1
            If stat.Arguments(j).Symbol Is Me Then
              ' The first Lock or Unlock argument promotes to Short, and later ones to Integer.
              Dim tempName As String = IIF(j = 0, "Short", "Integer")
              typeName = TranslateHelpers.PromoteTypeName(typeName, tempName, False, Nothing)
            End If
          Next
        Case "input"
          If argCount >= 1 AndAlso stat.Arguments(0).Symbol Is Me Then typeName = TranslateHelpers.PromoteTypeName(typeName, "Short", False, Nothing)
        Case "line input"
          If argCount >= 1 AndAlso stat.Arguments(0).Symbol Is Me Then
            typeName = TranslateHelpers.PromoteTypeName(typeName, "Short", False, Nothing)
          ElseIf argCount >= 2 AndAlso stat.Arguments(1).Symbol Is Me Then
            typeName = TranslateHelpers.PromoteTypeName(typeName, "String", False, Nothing)
          End If
        Case "get", "put"
          ' Get and Put promote the first argument to Short and the third to Integer.
          If argCount >= 1 AndAlso stat.Arguments(0).Symbol Is Me Then
            typeName = TranslateHelpers.PromoteTypeName(typeName, "Short", False, Nothing)
          ElseIf argCount >= 3 AndAlso stat.Arguments(2).Symbol Is Me Then
            typeName = TranslateHelpers.PromoteTypeName(typeName, "Integer", False, Nothing)
          End If
        ' Other statements only turn a Variant or scalar into Object when the symbol is used as an
        ' object.
        Case Else
          ' infers from formatting and 'is' expressions
          If regexExpressionDependant.IsMatch(stat.CodeText) AndAlso IsAnyOf(typeName, "Variant", "Byte", "Boolean", "Integer", "Long", "Single", "Double", "String", "Date", "Currency") Then typeName = "Object"
      End Select
      ' An empty name means inference was abandoned, so the scan stops.
      If typeName = "" Then Exit For
    Next

    Return typeName
  End Function
#End Region

  Public Function GetLiteralValue() As Object
    ' Converts the literal's source text to a value. Quotes and # delimiters are stripped,
    ' keywords map to True, False, an empty string or Nothing, and numbers are parsed according to
    ' their type character.
    If Me.Kind <> SymbolKind.Literal AndAlso VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()

    Dim text As String = Me.Name
    If text.Length = 0 Then Return text

    Dim firstLetter As Char = text.Chars(0)
    Dim lastLetter As Char = text.Chars(text.Length - 1)

    ' string or a date literal
    If firstLetter = """"c AndAlso lastLetter = """"c Then
      Return text.Substring(1, text.Length - 2)
    ElseIf firstLetter = "#"c AndAlso lastLetter = "#"c Then
      ' Date literals are parsed with VB6Methods.CDate6.
      Return VB6Methods.CDate6(text.Substring(1, text.Length - 2))
    ElseIf IsAnyOf(text, "True", "False") Then
      Return CBool(text)
    ElseIf IsAnyOf(text, "vbNullString") Then
      Return ""
    ElseIf IsAnyOf(text, "Nothing", "Empty", "Null") Then
      Return Nothing
    End If

    ' remove typechar, if any
    If "%&!#@".IndexOf(lastLetter) >= 0 Then text = text.Substring(0, text.Length - 1)
    ' Hex and octal literals become Short when they fit and have no & suffix, unless written with
    ' five hex or six octal digits. So "&H10" gives Short 16, while "&H10&" and "&H00010" give
    ' Integer 16.
    If Regex.IsMatch(text, "^[-+]?(&O[0-7]+|&H[0-9A-F]+)$", RegexOptions.IgnoreCase) Then
      Dim i As Integer = CInt(Val(text))
      If lastLetter <> "&"c AndAlso i >= Short.MinValue AndAlso i <= Short.MaxValue AndAlso Not Regex.IsMatch(text, "&O[0-7]{6}|&H[0-9A-F]{5}", RegexOptions.IgnoreCase) Then
        Return CType(i, Short)
      Else
        Return i
      End If
    ElseIf lastLetter = "%"c AndAlso Short.TryParse(text, Nothing) Then
      Return Short.Parse(text)
    ElseIf lastLetter = "&"c AndAlso Int32.TryParse(text, Nothing) Then
      Return Int32.Parse(text)
    ElseIf lastLetter = "!"c AndAlso Single.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Nothing) Then
      Return Single.Parse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture)
    ElseIf lastLetter = "#"c AndAlso Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Nothing) Then
      Return Double.Parse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture)
    ElseIf lastLetter = "@"c AndAlso Decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, Nothing) Then
      Return Decimal.Parse(text, NumberStyles.Number, CultureInfo.InvariantCulture)
    ElseIf Short.TryParse(text, Nothing) Then
      Return Short.Parse(text)
    ElseIf Int32.TryParse(text, Nothing) Then
      Return Int32.Parse(text)
    ElseIf Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Nothing) Then
      Return Double.Parse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture)
    Else
      If VB6SpecialMethods.ConditionalBreak(1) Then
        Debugger.Break()
      End If
      Return Nothing
    End If
  End Function

  Public Function GetDefaultValue(Optional declarationText As String = "", Optional onlyIfObject As Boolean = False) As String
    ' C# output follows its own rules in GetDefaultValueCS.
    If TranslateHelpers.UseCSharp Then
      Return GetDefaultValueCS(declarationText, onlyIfObject)
    End If

    Dim defValue As String = "Nothing"

    ' Arrays and declarations ending in ")" keep Nothing.
    If Not Me.IsArray AndAlso Not declarationText.EndsWith(")") Then
      ' get default value according to VB6 rules
      Select Case Me.TypeName.ToLower
        ' Defaults follow the VB6 type first; optional Variant parameters default to
        ' MissingValue6, and enums to 0.
        Case "integer", "long", "single", "double", "byte", "currency" : defValue = "0"
        Case "boolean" : defValue = "False"
        Case "date" : defValue = "EmptyDate6"
        Case "string" : defValue = """"""
        Case "variant" : If (Me.IsOptionalParameter) Then defValue = "MissingValue6"
        Case Else
          If IsEnumValue() Then defValue = "0"
      End Select

      ' get suitable default value according to target type
      ' (this also considers LibDeclares, hence NetType is the primary source)
      Dim netTypeName As String = Me.GetNetTypeName
      ' An explicit As clause in declarationText overrides the symbol's .NET type name, so "Dim x
      ' As Short" yields "0" whatever TypeName says.
      Dim m As Match = Regex.Match(declarationText, "\bAs\s+(?<type>Byte|Boolean|Short|Integer|Long|Single|Double|Decimal|Date|String|Object)\b", RegexOptions.IgnoreCase)
      If m.Success Then netTypeName = m.Groups("type").Value
      Select Case netTypeName.ToLower
        Case "short", "integer", "long", "single", "double", "byte", "decimal" : defValue = "0"
        Case "boolean" : defValue = "False"
        Case "date" : defValue = "EmptyDate6"
        Case "string", "stringbuilder6" : defValue = """"""
        Case "object" : defValue = "Nothing"
      End Select

      ' With onlyIfObject, a value is returned only for String, Object or StringBuilder6 targets,
      ' and an empty string otherwise.
      If onlyIfObject Then
        If Not IsAnyOf(netTypeName, "String", "Object", "StringBuilder6") Then defValue = ""
      End If
    End If
    Return defValue
  End Function

  Public Function GetDefaultValueCS(Optional declarationText As String = "", Optional onlyIfObject As Boolean = False, Optional converter As ExpressionConverter = Nothing) As String
    Dim defValue As String = "null"

    ' A declaration starting with a C# value type returns that type's default at once, so "int x"
    ' gives "0"; one starting with an access modifier falls through to the checks below.
    If Not String.IsNullOrEmpty(declarationText) Then
      Dim args As String() = declarationText.Trim() _
        .Split(New Char() {" "c})
      Dim declaredType As String = args(0)
      Select Case declaredType
        Case "bool" : Return "false"
        Case "byte", "short", "int", "float", "double", "decimal" : Return "0"
        Case "string" : Return """"""
        Case "DateTime" : Return OutputCode.FormatCode("§h.EmptyDate")
      End Select
    End If

    ' The remaining cases repeat the VB6 rules with C# spellings; the converter, when given, also
    ' recognizes enum type names.
    If Not Me.IsArray AndAlso Not declarationText.EndsWith(")") Then
      ' get default value according to VB6 rules
      Select Case Me.TypeName.ToLower
        Case "integer", "long", "single", "double", "byte", "currency" : defValue = "0"
        Case "boolean" : defValue = "false"
        Case "date" : defValue = OutputCode.FormatCode("§h.EmptyDate")
        Case "string" : defValue = """"""
        Case Else
          If IsEnumValue() OrElse converter IsNot Nothing AndAlso converter.IsEnumTypeNameCS(Me.TypeName) Then defValue = "0"
      End Select

      ' get suitable default value according to target type
      ' (this also considers LibDeclares, hence NetType is the primary source)
      Dim netTypeName As String = Me.GetNetTypeName()
      ' Reads the type from a C# declaration with an optional access modifier, so "private string
      ' s" yields "string" and therefore an empty string literal.
      Dim m As Match = Regex.Match(declarationText, "^\s*(public|private|internal)?\s*(?<type>[A-Za-z0-9_\.]+)\s+(?<var>\w+)", RegexOptions.IgnoreCase)
      If m.Success Then netTypeName = m.Groups("type").Value
      Select Case netTypeName.ToLower
        Case "short", "integer", "long", "single", "double", "byte", "decimal" : defValue = "0"
        Case "boolean" : defValue = "false"
        Case "date" : defValue = OutputCode.FormatCode("§h.EmptyDate")
        Case "string", "stringbuilder6" : defValue = """"""
        Case "object" : defValue = "null"
        Case Else
          If converter IsNot Nothing AndAlso converter.IsEnumTypeNameCS(netTypeName) Then defValue = "0"
      End Select

      If onlyIfObject Then
        If Not IsAnyOf(netTypeName, "String", "Object", "StringBuilder6") Then defValue = ""
      End If
    End If
    Return defValue
  End Function

  Public Function GetDefaultSymbol(prjItem As VBProjectItem, emptyName As Boolean) As VBSymbol
    Dim symb As VBSymbol = Me
    Select Case symb.Kind
      ' For variables, parameters, components, properties and functions, the default member is
      ' searched on the assumed type instead of on the symbol itself.
      Case SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Component, SymbolKind.Property, SymbolKind.TypeItem, SymbolKind.Function
        symb = symb.EvalAssumedTypeSymbol(prjItem)
        If symb Is Nothing Then Return Nothing
    End Select
    For Each subSymb In symb.Symbols
      ' emptyName selects between the unnamed copy that CreateChildSymbols makes of a default
      ' property and a named default member.
      If subSymb.IsDefaultMember(False) AndAlso (subSymb.Name.Length = 0) = emptyName Then Return subSymb
    Next
    Return Nothing
  End Function

  Public Function GetReturnSymbol() As VBSymbol
    Dim symb As VBSymbol = Me
    ' Functions and Property Gets return their child flagged ReturnVariable. A combined Property
    ' delegates to its Get procedure through the project item's property table, and otherwise
    ' falls back to its own children.
    If symb.IsKindOf(SymbolKind.Function, SymbolKind.PropertyGet) Then
      For Each subSymb In Symbols
        If subSymb.TestModifiers(SymbolModifiers.ReturnVariable) Then Return subSymb
      Next
    ElseIf Me.Kind = SymbolKind.Property Then
      Dim currentContextSymbol = Me.GetProjectItemSymbol()
      If currentContextSymbol IsNot Nothing Then
        Dim currentContext As VBProjectItem = currentContextSymbol.GetProjectItem()
        Dim currProp As VBPropertyData = Nothing
        If currentContext IsNot Nothing AndAlso currentContext.Properties.TryGetValue(Me.Name, currProp) AndAlso currProp.GetSymbol IsNot Nothing Then
          Return currProp.GetSymbol.GetReturnSymbol()
        Else
          For Each subSymb In Symbols
            If subSymb.TestModifiers(SymbolModifiers.ReturnVariable) Then Return subSymb
          Next
        End If
      End If
    End If
    Return Nothing
  End Function

  Public Function GetParameterIndex(paramName As String) As Integer
    ' Indexes Symbols rather than Parameters, so it relies on parameters being the first children.
    For i As Integer = 0 To ParametersCount - 1
      If EqualStrings(Symbols(i).Name, paramName) Then Return i
    Next
    Return -1
  End Function

  Public Function GetPropertyData() As VBPropertyData
    Dim propData As VBPropertyData = Nothing
    If Me.ParentSymbol IsNot Nothing Then
      Dim prjItem As VBProjectItem = Me.ParentSymbol.GetProjectItem()
      If prjItem IsNot Nothing Then
        ' An unnamed default property is looked up under the project item's default member name.
        If Me.Name = "" AndAlso Me.IsDefaultProperty() Then
          prjItem.Properties.TryGetValue(prjItem.DefaultMemberName, propData)
        Else
          prjItem.Properties.TryGetValue(Me.Name, propData)
        End If
      End If
    End If
    Return propData
  End Function

  ''' <summary>
  ''' Kind, parameter count, a function's return type and each parameter's TypeName must be equal.
  ''' ByVal flags are compared only on request, and parameter names are ignored.
  ''' </summary>
  Public Function CompareSignature(symbol As VBSymbol, includeByrefByval As Boolean) As Boolean
    If Me.Kind <> symbol.Kind Then Return False
    If Me.ParametersCount <> symbol.ParametersCount Then Return False
    If Me.IsFunction() AndAlso Me.TypeName <> symbol.TypeName Then Return False
    For i As Integer = 0 To Me.ParametersCount - 1
      Dim thisParam As VBSymbol = Me.Parameters(i)
      Dim otherParam As VBSymbol = symbol.Parameters(i)
      If thisParam.TypeName <> otherParam.TypeName Then Return False
      If includeByrefByval Then
        If thisParam.TestModifiers(SymbolModifiers.ByVal) <> otherParam.TestModifiers(SymbolModifiers.ByVal) Then Return False
      End If
    Next
    Return True
  End Function

  ''' <summary>
  ''' Returns the list of symbols in symbolList whose signature matches this symbol's signature
  ''' </summary>
  Public Function CompareSignatures(symbolList As List(Of VBSymbol), includeByrefByval As Boolean) As List(Of VBSymbol)
    Dim result As New List(Of VBSymbol)
    For Each symb As VBSymbol In symbolList
      If Me.CompareSignature(symb, includeByrefByval) Then result.Add(symb)
    Next symb
    Return result
  End Function

  ''' <summary>
  ''' Returns a cloned symbol
  ''' </summary>
  Public Function CreateCloneSymbol(name As String, Optional parentSymbol As VBSymbol = Nothing, Optional includeParameters As Boolean = False) As VBSymbol
    ' The constructor registers the clone with parentSymbol. TypeName is then copied over the
    ' name-derived one, and parameters are cloned into the new symbol when requested.
    Dim symb As New VBSymbol(name, Nothing, parentSymbol, Me.Kind, Me.Scope, Me.Modifiers)
    symb.TypeName = Me.TypeName
    symb.TypeSymbol = Me.TypeSymbol
    symb.Value = Me.Value
    If includeParameters Then
      For Each param As VBSymbol In Me.Parameters
        param.CreateCloneSymbol(param.Name, symb, False)
      Next
    End If
    Return symb
  End Function

  Public Function HasAsAnyParameters() As Boolean
    For Each param As VBSymbol In Me.Parameters
      If EqualStrings(param.TypeName, "Any") Then Return True
    Next
    Return False
  End Function


#Region "Net Names"

  Public Function GetAliasName(Optional ByRef methodList As String = Nothing) As String
    ' A Declare stores "library#entry" in Value; the split is limited to two parts, so only the
    ' first "#" separates them, as in "mylib#DoWork".
    If Me.IsDeclare Then
      Dim declareValue As String = Me.Value.ToString
      Dim parts As String() = declareValue.Split(New Char() {"#"c}, 2)
      Dim libName As String = parts(0)
      Dim methodName As String = parts(1)

      Return TranslateHelpers.GetDeclareAlias(libName, methodName, methodList, Nothing)
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Returns the NetName property pointing to a cached copy of GetNetName()
  ''' </summary>
  Public Property NetName As String
    Get
      ' Computed once without a context; later renames need the setter or a direct call to
      ' GetNetName.
      If m_NetName Is Nothing Then m_NetName = GetNetName()
      Return m_NetName
    End Get
    Set(value As String)
      m_NetName = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the name used for this symbol in the generated code
  ''' </summary>
  Friend Function GetNetName(Optional context As VBSymbol = Nothing) As String

    ' when used inside a class, returns the "short" type name
    If Kind = SymbolKind.ClassVar AndAlso TestModifiers(SymbolModifiers.DefaultInstance) AndAlso TypeSymbol IsNot Nothing Then
      ' Default instances take the name of their type, with _DefInstance appended for data
      ' environments.
      Dim instanceName As String = TypeSymbol.NetName
      If TypeSymbol.Kind = SymbolKind.DataEnvironment Then instanceName &= "_DefInstance"
      Return instanceName
    End If

    ' check for pragmas targeting this symbol
    Dim setName As String = GetTextPragma("setname", Nothing)
    ' The first symbol renamed to a given name is recorded in its parent's RenamedSymbols.
    If setName IsNot Nothing Then
      If ParentSymbol IsNot Nothing AndAlso Not ParentSymbol.RenamedSymbols.ContainsKey(setName) Then ParentSymbol.RenamedSymbols.Add(setName, Me)
      Return setName
    End If

    ' read translate attribute
    Dim translateAttr As VB6TranslateAttribute = Nothing
    Dim ty As Type = TryCast(Me.Value, Type)
    If ty IsNot Nothing Then
      translateAttr = GetCustomAttribute(Of VB6TranslateAttribute)(ty)
    Else
      translateAttr = TryCast(Me.Value, VB6TranslateAttribute)
    End If
    ' Library members with a translate attribute use its member name, or its C# member name for C#
    ' output.
    If translateAttr IsNot Nothing Then
      Dim memberName As String = translateAttr.MemberName
      ' special cases for renamed VB6 library method and properties
      If TranslateHelpers.UseCSharp Then
        memberName = translateAttr.MemberNameCS
      ElseIf translateAttr.SupportsNull AndAlso context IsNot Nothing AndAlso context.GetBooleanPragma("nullsupport", False) Then
        If Not memberName.EndsWith("6") Then memberName &= "6"
        If memberName.StartsWith("VB.") Then memberName = memberName.Substring(3)
      End If
      Return memberName
    End If

    ' VB6 events -> NET events
    If Kind = SymbolKind.Event Then
      Dim translatedName As String = TranslateEvent(Name)
      If Name <> translatedName Then Return translatedName
    End If

    ' renames Initialize/Terminate handlers of project items
    If ParentSymbol IsNot Nothing AndAlso TypeOf ParentSymbol.Value Is VBProjectItem Then
      Dim prjItem As VBProjectItem = ParentSymbol.GetProjectItem(False)
      Dim projItemFormat As String = prjItem.Kind.ToString
      ' Matches handlers named after the item kind, so Class_Initialize becomes
      ' Class_Initialize_VB6. MDIForm_ handlers lose their first three letters (giving
      ' "Form_Terminate_VB6"), and property page or user document handlers switch to the
      ' UserControl prefix.
      Dim m As Match = Regex.Match(Name, "^" & projItemFormat & "_(?<suffix>Initialize|Terminate)$", RegexOptions.IgnoreCase)
      If m.Success Then
        Dim handlerName As String = OutputCode.FormatCode("§0_§1_VB6", projItemFormat, Functions.ProperCase(m.Groups("suffix").Value))
        If StartsWithAnyOf(handlerName, "MDIForm_") Then handlerName = handlerName.Substring(3)
        handlerName = Regex.Replace(handlerName, "^(PropertyPage_|UserDocument_)", "UserControl_")
        Return handlerName
      ElseIf Me.IsCodeBlock AndAlso prjItem.EventSymbols.ContainsKey(Name) Then
        Return Name & "_RENAMED"
      End If
    End If

    ' avoid conflicts with .NET members
    If IsAnyOf(Name, "Dispose", "Finalize") Then Return Name & "_VB6"
    ' Members flagged Enumerator are exposed as GetEnumerator.
    If TestModifiers(SymbolModifiers.Enumerator) Then Return "GetEnumerator"
    ' Controls on forms, user controls, user documents, property pages or their library classes
    ' becomes Controls6.
    If Name = "Controls" AndAlso ParentSymbol IsNot Nothing Then
      If ParentSymbol.Kind = SymbolKind.Form OrElse ParentSymbol.Kind = SymbolKind.UserControl OrElse
         ParentSymbol.Kind = SymbolKind.UserDocument OrElse ParentSymbol.Kind = SymbolKind.PropertyPage OrElse
         (ParentSymbol.Kind = SymbolKind.Class AndAlso
           IsAnyOf(ParentSymbol.FullName, "VB.Form", "VB.MdiForm", "VB.UserControl", "VB.UserDocument", "VB.PropertyPage")) Then
        Return "Controls6"
      End If
    ElseIf Name = "Forms" AndAlso ParentSymbol IsNot Nothing AndAlso ParentSymbol.FullName = "VB.Global" Then
      ' Forms on VB.Global becomes Forms6 for VB output, and a formatted placeholder expression
      ' for C#.
      Return IIF(Not TranslateHelpers.UseCSharp, "Forms6", OutputCode.FormatCode("§p.Forms"))
    ElseIf IsAnyOf(Name, "Size") Then
      Dim projItem As VBSymbol = GetProjectItemSymbol()
      ' Size inside a user control becomes Size6.
      If projItem IsNot Nothing AndAlso projItem.Kind = SymbolKind.UserControl Then Return Name & "6"
    ElseIf IsAnyOf(Name, "Value") AndAlso Kind = SymbolKind.Parameter AndAlso ParentSymbol IsNot Nothing AndAlso ParentSymbol.IsKindOf(SymbolKind.Property, SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then
      ' A parameter named Value is renamed, except for the value parameter of a Property Let or
      ' Set.
      If ParentSymbol.IsKindOf(SymbolKind.PropertyLet, SymbolKind.PropertySet) AndAlso ParentSymbol.LastParameter Is Me Then
        ' the last parameter of Property Let/Set keeps its name here
      Else
        Return "Value_RENAMED"
      End If
    End If
    If TranslateHelpers.UseCSharp AndAlso Kind = SymbolKind.Class AndAlso IsAnyOf(Name, "Properties") Then Return (Name & "_RENAMED")

    Dim retName As String = Me.Name

    If TranslateHelpers.UseCSharp Then
      ' C# static locals are prefixed with their procedure and accessor when the name clashes with
      ' an item member, is implicit, or occurs in more than one procedure; a static count inside
      ' Property Get Total becomes TotalGet_count.
      If Me.Kind = SymbolKind.LocalVar AndAlso (Me.TestModifiers(SymbolModifiers.Static) OrElse Me.ParentSymbol.TestModifiers(SymbolModifiers.Static)) Then
        ' distinguish StaticVariables, following convention <PropName>_<VarName>
        Dim prjItem As VBProjectItem = GetProjectItem(True)

        ' renames when the name is not unique in the project item
        If prjItem.Symbol.Symbols(Me.Name) IsNot Nothing OrElse Me.TestModifiers(SymbolModifiers.ImplicitlyDeclared) OrElse prjItem.LocalStaticVariables(Me.Name) > 1 Then
          Dim propName As String = Me.ParentSymbol.Name
          Select Case ParentSymbol.Kind
            Case SymbolKind.PropertyGet : propName &= "Get"
            Case SymbolKind.PropertyLet : propName &= "Let"
            Case SymbolKind.PropertySet : propName &= "Set"
          End Select
          retName = OutputCode.FormatCode("§0_§1", propName, retName)
        End If
      End If

      ' C# property setters name their value parameter "value".
      If Kind = SymbolKind.Parameter AndAlso (ParentSymbol.Kind = SymbolKind.PropertyLet OrElse ParentSymbol.Kind = SymbolKind.PropertySet) AndAlso Me Is ParentSymbol.LastParameter Then
        ' renames a property's last parameter as 'value'
        retName = "value"
      ElseIf Me.IsKindOf(SymbolKind.Class, SymbolKind.Enum, SymbolKind.Type) AndAlso Me.IsExternal AndAlso ty IsNot Nothing Then
        ' uses native name for external symbols
        retName = ty.FullName
      ElseIf ParentSymbol IsNot Nothing AndAlso retName = ParentSymbol.NetName AndAlso Me.IsCodeBlock Then
        ' apply suffix RENAMED in C# for properties with same name as its parent class
        ' this is useful to avoid double declarations for partial property Let and Get in generated .Designer files
        retName = retName & "_RENAMED"
      End If
    End If

    ' normalize name (only when solution is loaded)
    If VBSolution.RenameEngine IsNot Nothing Then retName = VBSolution.RenameEngine.RenameSymbol(Me, retName)

    ' apply symbol-specific renaming rules
    retName = SpecialRulesManager.GetSymbolNetName(Me, retName)

    ' rename name when conflicting with base classes member or its siblings
    If Kind = SymbolKind.Component OrElse Kind = SymbolKind.ClassVar Then
      ' Class variables and components must not shadow members of the Form or UserControl base
      ' class, so a control named Text on a form becomes Text_RENAMED.
      Dim canBeInstanceControl As Boolean = True
      Dim projItem As VBSymbol = GetProjectItemSymbol()
      If projItem IsNot Nothing Then
        Dim projitemData As VBProjectItem = projItem.GetProjectItem()
        If (projitemData.IsForm AndAlso GetType(System.Windows.Forms.Form).GetMember(retName).Length > 0) OrElse
           (projitemData.RendersAsUserControl AndAlso GetType(System.Windows.Forms.UserControl).GetMember(retName).Length > 0) Then
          Return retName & "_RENAMED"
        End If
      End If
      If Kind = SymbolKind.Component Then
        If IsAnyOf(retName, "New") Then Return retName & "_RENAMED"
        ' Control arrays cannot be instance controls, which changes how reserved names and type
        ' names are renamed.
        canBeInstanceControl = Not Me.TestModifiers(SymbolModifiers.Array)
        Return TranslateHelpers.RenameIfTypeName(TranslateHelpers.RenameIfReserved(retName, canBeInstanceControl), canBeInstanceControl)
      End If
    End If

    ' on methods/properties, translate names on the base 
    ' of external typeName mapping table
    If Me.IsMethodOrProperty Then
      ' A method or property named Object is escaped as a reserved word in VB.
      If Not TranslateHelpers.UseCSharp AndAlso IsAnyOf(retName, "Object") Then Return TranslateHelpers.RenameAsReserved(retName, False)
      If ParentSymbol IsNot Nothing Then
        Dim ownerTy As Type = TryCast(ParentSymbol.Value, Type)
        ' Project items use the .NET base class of their kind to look up translated member names.
        If ownerTy Is Nothing AndAlso ParentSymbol.IsProjectItem Then ownerTy = TranslateHelpers.GetNetBaseClass(ParentSymbol.GetProjectItem.Kind)
        Dim vb6ObjectAttr As VB6ObjectAttribute = Nothing
        If ownerTy IsNot Nothing AndAlso TryGetCustomAttribute(ownerTy, vb6ObjectAttr) AndAlso vb6ObjectAttr.TranslateMembers.Length > 0 Then
          Dim translatedMemberName As String = ParseHelpers.FindNameInPairList(vb6ObjectAttr.TranslateMembers, retName, False, Nothing)
          If Not String.IsNullOrEmpty(translatedMemberName) Then Return translatedMemberName
        End If
      End If
    End If

    ' Enum items follow their own renaming and skip the reserved-word checks below.
    If Me.Kind = SymbolKind.EnumItem Then Return TranslateHelpers.RenameEnum(retName)

    ' renames parameters, variable and consts if they conflicts with type names
    retName = TranslateHelpers.RenameIfReserved(retName, False)
    ' Only variables and constants are renamed for clashes with type names.
    If Me.IsVariableOrConstant(False) Then retName = TranslateHelpers.RenameIfTypeName(retName, False)
    Return retName
  End Function


  Public Function GetNetTypeName(Optional typeName As String = Nothing) As String
    ' Without an explicit name, the type symbol's NetName is used; an unresolved type yields an
    ' empty string.
    If typeName Is Nothing Then
      If Me.TypeSymbol Is Nothing Then Return ""
      typeName = Me.TypeSymbol.NetName
    End If
    Dim trans As String = typeName
    Dim pragma As VBPragma = Me.SearchPragma("settype")
    If pragma IsNot Nothing Then
      trans = pragma.Arguments(0)
    Else
      pragma = Me.SearchPragma("changetype", Me.TypeName)
      If pragma IsNot Nothing Then trans = pragma.Arguments(1)
    End If
    ' C# does not use VB6Variant, so that mapping is ignored there.
    If TranslateHelpers.UseCSharp AndAlso EqualStrings(trans, "VB6Variant") Then Return typeName
    Return trans
  End Function

  Public Function NetNameWithClassSuffix(Optional typeName As String = Nothing) As String
    If String.IsNullOrEmpty(typeName) Then typeName = NetName
    ' Inserts Class before a closing parenthesis or angle bracket, or at the end: "Foo" becomes
    ' "FooClass", "List(Of Foo)" becomes "List(Of FooClass)" and "List<Foo>" becomes
    ' "List<FooClass>".
    If Me.TestModifiers(SymbolModifiers.UseClassSuffix) Then
      If Not TranslateHelpers.UseCSharp Then
        ' appends "Class" to the type name
        typeName = Regex.Replace(TranslateHelpers.DropSquareBrackets(typeName), "(\)$|(?<!\))$)", "Class$0")
      Else
        typeName = Regex.Replace(typeName, "(>$|(?<!\>)$)", "Class$0")
      End If
    End If
    Return typeName
  End Function

  ''' <summary>
  ''' Returns the translated name of a VB6 event
  ''' </summary>
  Public Function TranslateEvent(eventName As String, Optional includeExternal As Boolean = False) As String
    Dim translateEvents As String = GetTextPragma("translateevents", "")
    If translateEvents.Length = 0 Then
      If includeExternal AndAlso TypeOf Value Is Type Then
        Dim attr As VB6ObjectAttribute = GetCustomAttribute(Of VB6ObjectAttribute)(CType(Value, Type))
        If attr IsNot Nothing Then translateEvents = attr.TranslateEvents
      End If
    End If
    If translateEvents.Length > 0 Then
      ' Pairs have the form Old=New, so "Click=OnClick" turns Click into OnClick; the event name
      ' is matched case-insensitively.
      Dim m As Match = Regex.Match(translateEvents, "\b" & eventName & "=(?<newname>.+?)\b", RegexOptions.IgnoreCase)
      If m.Success Then eventName = m.Groups("newname").Value
    End If
    Return eventName
  End Function

  Public Function SupportsLateBinding() As Boolean
    ' A form's control collection is always early bound.
    If Me.NetType Is GetType(System.Windows.Forms.Control.ControlCollection) Then Return False
    Dim netTypeName As String = GetNetTypeName(Me.TypeName)
    ' Falls back to the .NET type name when no VB6 type name maps.
    If String.IsNullOrEmpty(netTypeName) AndAlso Me.NetType IsNot Nothing Then netTypeName = Me.NetType.Name
    Return TypeSupportsLateBinding(netTypeName)
  End Function

  Public Function SupportsVariantConversion(Optional generatingCode As Boolean = False) As Boolean
    Dim ty As System.Type = Me.NetType
    If ty Is Nothing Then ty = TryCast(Value, Type)
    If ty IsNot Nothing Then
      ' A .NET type converts when VB6Variant has an implicit operator from it, or when the type
      ' has an implicit operator from VB6Variant that returns the type itself.
      Dim typeArg() As System.Type = {ty}
      Dim mi As MethodInfo = GetType(VB6Variant).GetMethod("op_Implicit", BindingFlags.Public Or BindingFlags.Static, Nothing, CallingConventions.Standard, typeArg, Nothing)
      If mi IsNot Nothing AndAlso mi.ReturnParameter.ParameterType Is GetType(VB6Variant) Then Return True
      typeArg = {GetType(VB6Variant)}
      mi = ty.GetMethod("op_Implicit", BindingFlags.Public Or BindingFlags.Static, Nothing, CallingConventions.Standard, typeArg, Nothing)
      If mi Is Nothing OrElse mi.ReturnParameter.ParameterType IsNot ty Then Return False
      Return True
    Else
      If IsProjectItem() AndAlso Not Me.Kind = SymbolKind.Module Then
        If Not generatingCode Then
          Dim rm As ClassRenderMode = GetProjectItem.RenderMode
          If rm = ClassRenderMode.ClassAndInterface OrElse rm = ClassRenderMode.Interface Then Return False
        End If
        Return GetBooleanPragma("variantconversionsupport", False)
      End If
      Return False
    End If
  End Function

  ''' <summary>
  ''' Creates the child symbols for the members exported by a .NET type,
  ''' recursing into its base classes where needed.
  ''' </summary>
  ''' <param name="ty">Type to be translated into a VBSymbol subtree</param>
  ''' <param name="reInheritedMembers">RegEx for the member names to import from base classes</param>
  Friend Sub CreateChildSymbols(ty As Type,
                        Optional reInheritedMembers As System.Text.RegularExpressions.Regex = Nothing,
                        Optional defaultMemberName As String = "")

    ' Remembered so the reflection error trace can name the assembly, and restored at the end.
    Dim prevAsm As System.Reflection.Assembly = TranslateHelpers.AssemblyUnderExamination
    TranslateHelpers.AssemblyUnderExamination = ty.Assembly

    Dim attr As VB6ObjectAttribute = GetCustomAttribute(Of VB6ObjectAttribute)(ty)
    ' A VB6ObjectAttribute on the type sets the default member name, overriding the argument.
    If attr IsNot Nothing Then defaultMemberName = attr.DefaultMember

    Dim multiMethods As StringDictionary(Of List(Of VBSymbol)) = Nothing
    Dim prjRef As VBProject = Nothing
    ' For C# output under a project reference, the referenced project collects the method
    ' overloads.
    If TranslateHelpers.UseCSharp AndAlso ParentSymbol IsNot Nothing AndAlso ParentSymbol.Kind = SymbolKind.PrjReference Then
      prjRef = CType(ParentSymbol.Value, VBProjectReference).Project
    End If

    ' A COM interface with a CoClass is explored through that class instead.
    If ty.IsInterface AndAlso GetCustomAttribute(Of Runtime.InteropServices.CoClassAttribute)(ty) IsNot Nothing AndAlso
                                GetCustomAttribute(Of ComImportAttribute)(ty) IsNot Nothing Then
      ty = GetCustomAttribute(Of Runtime.InteropServices.CoClassAttribute)(ty).CoClass
    End If

    ' skips language constants
    Dim canHaveConstants As Boolean = ParseHelpers.IsComClassWithConstants(ty)

    ' DeclaredOnly keeps base class members out, since the recursion at the end adds them. Static
    ' members are included for enums, constant holders and library types.
    Dim bindingAttributes As BindingFlags = BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public
    If ty.IsEnum OrElse canHaveConstants OrElse ParseHelpers.IsLibraryName(ty.FullName) Then bindingAttributes = bindingAttributes Or BindingFlags.Static

    ' look for private fields in base classes of type UserControl
    If ty Is ExternalObjectsHelpers.DefaultUserControlType Then bindingAttributes = bindingAttributes Or BindingFlags.NonPublic

    Dim members As MemberInfo()
    ' Types whose members cannot be enumerated are traced and skipped.
    Try
      members = ty.GetMembers(bindingAttributes)
    Catch ex As Exception
      DebugHelpers.Trace("{0} while exploring type {1}", ex.Message, ty.FullName)
      Exit Sub
    End Try
    multiMethods = New StringDictionary(Of List(Of VBSymbol))

    ' examine each type member
    For Each memI As MemberInfo In members
      ' Each member is processed in its own Try, so a failing one is traced without stopping the
      ' others; in base classes, only members matching reInheritedMembers are imported.
      Try
        ' only reexpressed members are included in base classes
        If reInheritedMembers IsNot Nothing AndAlso Not reInheritedMembers.IsMatch(memI.Name) Then Continue For

        Dim subSymb As VBSymbol = Nothing
        Dim params As ParameterInfo() = Nothing
        Dim attr2 As VB6AnnotationAttribute = GetCustomAttribute(Of VB6AnnotationAttribute)(memI)

        If TypeOf memI Is FieldInfo Then
          ' member is a constant, enum value or public field 
          Dim memFi As FieldInfo = CType(memI, FieldInfo)
          ' Special-name and non-public fields are skipped.
          If memFi.IsSpecialName OrElse Not memFi.IsPublic Then Continue For
          ' Enum fields become EnumItems with NetType Int16; values within the Int32 range are
          ' stored as Integer, larger ones as Long.
          If ty.IsEnum Then
            subSymb = New VBSymbol(memI.Name, Nothing, Me, SymbolKind.EnumItem)
            subSymb.NetType = GetType(Int16)
            Dim enumValue As Long = CLng([Enum].Parse(ty, memI.Name, True))
            If enumValue >= Integer.MinValue AndAlso enumValue <= Integer.MaxValue Then
              subSymb.Value = CInt(enumValue)
            Else
              subSymb.Value = enumValue
            End If
          ElseIf canHaveConstants Then
            ' Constant classes expose their fields as EnumItems carrying the field's value.
            subSymb = New VBSymbol(memI.Name, Nothing, Me, SymbolKind.EnumItem)
            subSymb.NetType = GetMemberType(ty, memFi)
            subSymb.Value = GetConstantValue(memFi, subSymb.NetType)
          Else
            subSymb = New VBSymbol(memI.Name, Nothing, Me, SymbolKind.ClassVar)
            subSymb.NetType = GetMemberType(ty, memFi)
            ' Other fields become class variables, and literal static fields also carry their
            ' value.
            If memFi.IsStatic AndAlso memFi.IsLiteral Then
              subSymb.Value = GetConstantValue(memFi, subSymb.NetType)
            End If
          End If
        ElseIf TypeOf memI Is PropertyInfo Then
          ' member is a property
          Dim propInfo As PropertyInfo = CType(memI, PropertyInfo)
          ' Properties need a public or protected first accessor and must not be remapped by the
          ' type's TranslateProperties.
          Dim selAccessor As MethodInfo = propInfo.GetAccessors(True)(0)
          If propInfo.IsSpecialName OrElse (Not selAccessor.IsPublic AndAlso Not selAccessor.IsFamily) Then Continue For
          If attr IsNot Nothing AndAlso ParseHelpers.FindNameInPairList(attr.TranslateProperties, propInfo.Name, True, Nothing) IsNot Nothing Then Continue For
          subSymb = New VBSymbol(propInfo.Name, Nothing, Me, SymbolKind.[Property])
          subSymb.NetType = GetMemberType(ty, propInfo)
          params = propInfo.GetIndexParameters()
          ' Properties without a setter are marked ReadOnly.
          If Not propInfo.CanWrite Then subSymb.SetModifiers(SymbolModifiers.ReadOnly)
          ' UDT members become class variables and drop their index parameters.
          If Me.Kind = SymbolKind.Type Then
            subSymb.Kind = SymbolKind.ClassVar
            params = Nothing
          End If
        Else
          ' UDTs import only fields and properties.
          If Me.Kind = SymbolKind.Type Then Continue For
          If TypeOf memI Is MethodInfo Then
            ' member is a Sub or Function
            Dim methInfo As MethodInfo = CType(memI, MethodInfo)
            If methInfo.IsSpecialName OrElse (Not methInfo.IsPublic AndAlso Not methInfo.IsFamily) Then Continue For
            Dim retTy As Type = GetMemberType(ty, methInfo)
            params = methInfo.GetParameters()
            ' For C#, generated overloads are built without an owner, so they are not added to
            ' Symbols; instead they are collected per name for ExternalMethodOverloads.
            Dim preferOverload As Boolean = (prjRef IsNot Nothing AndAlso attr2 IsNot Nothing AndAlso attr2.GeneratedOverload)
            Dim ownerSymbol As VBSymbol = IIF(Not preferOverload, Me, Nothing)
            If retTy.FullName = "System.Void" Then
              subSymb = New VBSymbol(methInfo.Name, Nothing, ownerSymbol, SymbolKind.[Sub])
            Else
              subSymb = New VBSymbol(methInfo.Name, Nothing, ownerSymbol, SymbolKind.[Function])
              subSymb.NetType = retTy
            End If
            If preferOverload Then
              Dim [overloads] As List(Of VBSymbol) = Nothing
              If Not multiMethods.TryGetValue(methInfo.Name, [overloads]) Then
                [overloads] = New List(Of VBSymbol)()
                multiMethods.Add(methInfo.Name, [overloads])
              End If
              [overloads].Add(subSymb)
            ElseIf attr2 IsNot Nothing AndAlso CType(attr2.ParamDefaultValues, Object()) IsNot Nothing Then
              Dim defPrj As VBProject = prjRef
              If defPrj Is Nothing AndAlso ParentSymbol IsNot Nothing Then defPrj = TryCast(ParentSymbol.Value, VBProject)
              If defPrj Is Nothing AndAlso ParentSymbol IsNot Nothing AndAlso TypeOf ParentSymbol.Value Is VBProjectReference Then defPrj = CType(ParentSymbol.Value, VBProjectReference).Project
              If defPrj IsNot Nothing Then defPrj.Solution.ParametersDefaultValues.Add(subSymb, CType(attr2.ParamDefaultValues, Object()))
            End If
            ' Graphic methods are flagged with the Out modifier.
            If attr2 IsNot Nothing AndAlso attr2.GraphicMethod Then subSymb.SetModifiers(SymbolModifiers.Out)
          ElseIf TypeOf memI Is EventInfo Then
            ' member is a VB6 event
            Dim evtInfo As EventInfo = CType(memI, EventInfo)
            If evtInfo.IsSpecialName Then Continue For
            Dim eventName As String = evtInfo.Name
            ' Event names may be translated through the type's TranslateEvents pairs.
            If attr IsNot Nothing Then eventName = ParseHelpers.FindNameInPairList(attr.TranslateEvents, evtInfo.Name, True, evtInfo.Name)
            subSymb = New VBSymbol(eventName, Nothing, Me, SymbolKind.Event)
            ' explores parameters
            params = evtInfo.EventHandlerType.GetMethod("Invoke").GetParameters()
          End If
        End If

        If subSymb Is Nothing Then Continue For

        ' exploring parameters, if any
        CreateParametersSymbols(params, subSymb)

        ' remove [] from the type name (array-ness is marked by the [array] modifier)
        If subSymb.NetType IsNot Nothing AndAlso subSymb.NetType.IsArray Then
          subSymb.SetModifiers(SymbolModifiers.Array)
          subSymb.NetType = subSymb.NetType.GetElementType
        End If

        ' mark symbol as external
        If Me.IsExternal Then subSymb.SetModifiers(SymbolModifiers.[External])

        ' DispId 0 marks the default member in COM, alongside an explicitly given default member
        ' name.
        Dim dispId As Runtime.InteropServices.DispIdAttribute = GetCustomAttribute(Of Runtime.InteropServices.DispIdAttribute)(memI)
        If defaultMemberName = subSymb.Name OrElse (dispId IsNot Nothing AndAlso dispId.Value = 0) Then
          subSymb.SetModifiers(SymbolModifiers.[Default])
        ElseIf dispId IsNot Nothing AndAlso dispId.Value = -4 Then
          ' explicitly set '-4' DispId to enumerator members
          subSymb.SetModifiers(SymbolModifiers.Enumerator)
        End If

        ' save VB6TranslateAttribute into Value property. 
        Dim attr3 As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(memI)
        If attr3 IsNot Nothing Then
          ' The attribute replaces Value, so the previous value is kept in the attribute's
          ' ConstantValue.
          attr3.ConstantValue = subSymb.Value
          subSymb.Value = attr3
        End If

        ' add warning reporting for obsolete members
        Dim warningID As VB6WarningID = 0
        ' The annotation's warning takes precedence; warnings are registered with the owning
        ' project or referenced project.
        If attr2 IsNot Nothing Then warningID = attr2.WarningID
        If warningID = 0 AndAlso attr3 IsNot Nothing Then warningID = attr3.WarningID
        If warningID <> 0 Then
          Dim projRef As VBProject = TryCast(ParentSymbol.Value, VBProject)
          If projRef Is Nothing Then projRef = CType(ParentSymbol.Value, VBProjectReference).Project
          projRef.SymbolWithWarnings.Add(subSymb, warningID)
        End If

        ' creates an unnamed copy of the default property
        ' this is needed to circumvent a bug in ActiveX control member array mapped as default properties (e.g. TabStrip.Tabs(xx))
        If subSymb.IsDefaultMember(False) AndAlso subSymb.Kind = SymbolKind.Property Then
          ' Created without a parent so the constructor does not register it; the parent is set
          ' afterwards and the clone is added explicitly, with the original's scope, modifiers,
          ' type and parameters.
          Dim clonedSymbol As New VBSymbol("", Nothing, Nothing, subSymb.Kind, subSymb.Scope, subSymb.Modifiers)
          clonedSymbol.ParentSymbol = Me
          clonedSymbol.NetType = subSymb.NetType
          CreateParametersSymbols(params, clonedSymbol)
          Symbols.Add(clonedSymbol)
        End If
      Catch ex As Exception
        DebugHelpers.Trace(1, "{0} while exploring member {1}.{2}", ex.Message, ty.FullName, memI.Name)
      End Try
    Next memI

    ' apply special rules about the children symbol produced (when found)
    SpecialRulesManager.ParseTypeInTypeLib(Me, ty)

    ' search for methods implemented in the base class (recursively)
    Dim baseClass As Type = ty.BaseType
    ' Base classes are explored only for annotated types or for control, tool strip, wrapper,
    ' component, generic and power pack bases. The annotation can restrict the imported members
    ' through an anchored, case-insensitive InheritedMembers pattern.
    If baseClass IsNot Nothing AndAlso baseClass IsNot GetType(Object) Then
      If attr IsNot Nothing OrElse
         ExternalObjectsHelpers.DefaultControlType.IsAssignableFrom(baseClass) OrElse
         GetType(System.Windows.Forms.MenuStrip).IsAssignableFrom(baseClass) OrElse
         GetType(System.Windows.Forms.ToolStripItem).IsAssignableFrom(baseClass) OrElse
         GetType(VB6ControlWrapper).IsAssignableFrom(baseClass) OrElse
         GetType(VB6Component).IsAssignableFrom(baseClass) OrElse
         baseClass.IsGenericType OrElse IsVBPowerPackType(baseClass) Then
        If attr IsNot Nothing AndAlso attr.InheritedMembers.Length > 0 Then
          reInheritedMembers = New Regex("^(" & attr.InheritedMembers & ")$", RegexOptions.IgnoreCase)
        End If
        CreateChildSymbols(baseClass, reInheritedMembers, defaultMemberName)
      End If
    End If
    ' when a method of this symbol is member translated, then rename all subSymbols
    ' according to the translation requests (TranslateMethod or MemberName or PropName)
    If attr IsNot Nothing AndAlso attr.TranslateMembers.Length > 0 Then
      ' For each Old=New pair, the New member takes the Old name when no member of that name
      ' exists or the existing one has a different kind; with "Caption=Text", Text is renamed to
      ' Caption if Caption is absent.
      For Each m As Match In Regex.Matches(attr.TranslateMembers, "\b(?<old>\w+)=(?<new>\w+)\b")
        Dim oldName = m.Groups("old").Value
        Dim newName = m.Groups("new").Value
        Dim oldSymbol As VBSymbol = Symbols(oldName)
        Dim newSymbol As VBSymbol = Symbols(newName)
        If newSymbol IsNot Nothing AndAlso (oldSymbol Is Nothing OrElse oldSymbol.Kind <> newSymbol.Kind) Then
          newSymbol.Name = oldName
        End If
      Next
    End If

    If TranslateHelpers.UseCSharp Then
      ' Each overload list has the symbol registered under its name appended before being stored
      ' in the referenced project.
      For Each pair As KeyValuePair(Of String, List(Of VBSymbol)) In multiMethods
        Dim methodSymbol = Symbols(pair.Key)
        pair.Value.Add(methodSymbol)
        prjRef.ExternalMethodOverloads.Add(methodSymbol, pair.Value)
      Next
    End If

    TranslateHelpers.AssemblyUnderExamination = prevAsm
  End Sub

  Private Function IsVBPowerPackType(type As Type) As Boolean
    Return type.Namespace = "Microsoft.VisualBasic.PowerPacks" AndAlso
      IsAnyOf(type.Name, "LineShape", "RectangleShape", "OvalShape", "SimpleShape", "Shape", "DataRepeater")
  End Function

  ''' <summary>
  ''' Reading a member type can throw when its type cannot be loaded; the error is traced and Object
  ''' is used, so exploration continues.
  ''' </summary>
  Private Function GetMemberType(ty As Type, fi As FieldInfo) As Type
    Try
      Dim memTy As Type = fi.FieldType
      Return memTy
    Catch ex As Exception
      Return GetMemberTypeException(ex, ty, "field", fi)
    End Try
  End Function
  Private Function GetMemberType(ty As Type, pi As PropertyInfo) As Type
    Try
      Dim memTy As Type = pi.PropertyType
      Return memTy
    Catch ex As Exception
      Return GetMemberTypeException(ex, ty, "property", pi)
    End Try
  End Function
  Private Function GetMemberType(ty As Type, mi As MethodInfo) As Type
    Try
      Dim memTy As Type = mi.ReturnType
      Return memTy
    Catch ex As Exception
      Return GetMemberTypeException(ex, ty, "method", mi)
    End Try
  End Function
  ''' <summary>
  ''' Traces the failure together with the assembly under examination and returns Object as the
  ''' fallback type.
  ''' </summary>
  Private Function GetMemberTypeException(ex As Exception, ty As Type, memberType As String, mi As MemberInfo) As Type
    DebugHelpers.Trace(2, OutputCode.FormatCode("Error while analyzing §0 §1.§2 in assembly §3 (§4)§n§tException: §5§n", memberType, ty.FullName, mi.Name, TranslateHelpers.AssemblyUnderExamination.FullName, TranslateHelpers.AssemblyUnderExamination.Location, ex.Message))
    Return GetType(Object)
  End Function

  ' create parameters on subSymbols for given method parameter types
  Private Sub CreateParametersSymbols(paramInfos As ParameterInfo(), ownerSymbol As VBSymbol)
    ' A Nothing list, as for fields, adds nothing; unnamed parameters inside a list are skipped.
    If paramInfos Is Nothing Then Exit Sub

    ' translate parameters
    For Each param As ParameterInfo In paramInfos
      ' skips unnamed parameters
      If param.Name Is Nothing Then Continue For

      Dim isByRef As Boolean = False
      ' Created as an external parameter and registered with ownerSymbol by the constructor.
      Dim paramSym As New VBSymbol(param.Name, Nothing, ownerSymbol, SymbolKind.Parameter, SymbolScope.None, SymbolModifiers.[External])
      paramSym.NetType = param.ParameterType
      ' By-reference .NET parameters carry their element type; [Out] without [In] marks an out
      ' parameter.
      If paramSym.NetType.IsByRef Then
        isByRef = True
        paramSym.NetType = paramSym.NetType.GetElementType()
        Dim in_attr As InAttribute = GetCustomAttribute(Of InAttribute)(param)
        Dim out_attr As OutAttribute = GetCustomAttribute(Of OutAttribute)(param)
        If in_attr Is Nothing AndAlso out_attr IsNot Nothing Then
          paramSym.SetModifiers(SymbolModifiers.Out)
        End If
      End If
      ' Array parameters carry the element type plus the Array modifier, and also ParamArray when
      ' declared so.
      If paramSym.NetType.IsArray Then
        paramSym.SetModifiers(SymbolModifiers.Array)
        paramSym.NetType = paramSym.NetType.GetElementType()
        If Attribute.IsDefined(param, GetType(ParamArrayAttribute)) Then paramSym.SetModifiers(SymbolModifiers.ParamArray)
      End If
      ' Every parameter gets exactly one of ByRef or ByVal.
      paramSym.SetModifiers(IIF(isByRef, SymbolModifiers.ByRef, SymbolModifiers.ByVal))
      If param.IsOptional Then
        paramSym.SetModifiers(SymbolModifiers.Optional)
        ' Defaults are stored as source text: a null default becomes "Nothing", a string default
        ' is quoted, and a Missing marker or any other value uses ToString.
        If param.DefaultValue Is Nothing Then
          paramSym.Value = "Nothing"
        ElseIf paramSym.NetType Is GetType(String) AndAlso Not TypeOf param.DefaultValue Is Missing Then
          paramSym.Value = TranslateHelpers.EmbedInQuotes(param.DefaultValue.ToString(), False)
        Else
          paramSym.Value = param.DefaultValue.ToString()
        End If
      End If

      ' add only params not yet existing
      If Not ownerSymbol.Symbols.Contains(paramSym) Then
        ownerSymbol.Symbols.Add(paramSym)
      End If
    Next param
  End Sub

#End Region

#Region "References and assignments"

  Public Sub AddReferencingSymbol(symbol As VBSymbol)
    ' Created lazily; duplicates are ignored, so each referencing symbol appears once.
    If ReferencingSymbols Is Nothing Then ReferencingSymbols = New VBSymbolCollection
    If Not ReferencingSymbols.Contains(symbol) Then ReferencingSymbols.Add(symbol)
  End Sub

  Public Sub AddReferencedSymbol(symbol As VBSymbol)
    If ReferencedSymbols Is Nothing Then ReferencedSymbols = New VBSymbolCollection
    If Not ReferencedSymbols.Contains(symbol) Then ReferencedSymbols.Add(symbol)
  End Sub

  ''' <summary>
  ''' Returns True when the symbol is used without an explicit reference in code
  ''' (startup forms, event handlers, property procedures, interface members, etc.)
  ''' </summary>
  Public Function IsImplicitlyReferenced() As Boolean
    ' Symbols used by the runtime rather than by code count as referenced: modules, user controls,
    ' startup forms, global classes, Main, Initialize and Terminate handlers, property persistence
    ' handlers, property procedures, enumerators, interface implementations, event handlers and
    ' public members of class-and-interface items.
    Dim prjItem As VBProjectItem = Nothing
    Dim prj As VBProject = Nothing
    If ParentSymbol IsNot Nothing Then
      prjItem = ParentSymbol.GetProjectItem(False)
      prj = TryCast(ParentSymbol.Value, VBProject)
    End If

    If Me.IsKindOf(SymbolKind.Module, SymbolKind.UserControl) Then Return True
    If Kind = SymbolKind.Form AndAlso IsAnyOf(Name, prj.StartupObject, prj.StartupMdiChild) Then Return True
    If Kind = SymbolKind.Class AndAlso IsGlobalClass() Then Return True
    If Kind = SymbolKind.Sub Then
      If EqualStrings(Name, "Main") OrElse EndsWithAnyOf(Name, "_initialize", "_terminate") OrElse
         Regex.IsMatch(Name, "^(Form|UserControl|Class)_(InitProperties|WriteProperties|ReadProperties)$", RegexOptions.IgnoreCase) Then
        Return True
      End If
    End If
    If Me.IsKindOf(SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then Return True
    If TestModifiers(SymbolModifiers.Enumerator) Then Return True

    If prjItem IsNot Nothing Then
      If prjItem.FindInterfaceName(Me, Nothing) IsNot Nothing Then Return True
      If prjItem.FindEventSourceName(Me, Nothing, True) IsNot Nothing Then Return True
      If prjItem.RenderMode = ClassRenderMode.ClassAndInterface AndAlso IsPublic() Then Return True
    End If
    Return False
  End Function

  Public Function IsReferenced(recurse As Boolean) As Boolean
    Return IsReferenced(recurse, Nothing)
  End Function

  Private Function IsReferenced(recurse As Boolean, pendingSymbols As Stack(Of VBSymbol)) As Boolean
    If IsImplicitlyReferenced() Then Return True
    If Kind = SymbolKind.Form AndAlso GetProjectItem().Project.FormInstances(Name).IsReferenced(recurse) Then Return True
    If Kind = SymbolKind.DataEnvironment AndAlso GetProjectItem().Project.DataEnvironmentInstances(Name).IsReferenced(recurse) Then Return True
    If GetBooleanPragma("markasreferenced", False) Then Return True

    Dim itemSymb As VBSymbol = GetProjectItemSymbol()
    If itemSymb IsNot Nothing Then
      Dim prjItem As VBProjectItem = itemSymb.GetProjectItem()
      ' In DLL projects, public members of public items count as referenced when
      ' markpublicasreferenced is on.
      If prjItem.Project.RenderAsDll Then
        If IsAnyOf(prjItem.Symbol.ScopeText, "Public ") AndAlso GetBooleanPragma("markpublicasreferenced", False) Then
          If IsProjectItem() OrElse prjItem.PublicSymbols.Contains(Me) Then Return True
        End If
      End If
    End If

    If ReferencingSymbols Is Nothing OrElse ReferencingSymbols.Count = 0 Then Return False
    ' Without recursion, any referencing symbol counts.
    If Not recurse Then Return True

    ' avoids infinite recursion on recursive references
    If pendingSymbols Is Nothing Then pendingSymbols = New Stack(Of VBSymbol)()
    ' Recursion asks whether some referencing symbol is itself referenced. Property procedures are
    ' replaced by their property, and symbols already on the stack are skipped to stop cycles.
    pendingSymbols.Push(Me)
    Dim result As Boolean = False
    For Each refSymb As VBSymbol In ReferencingSymbols
      Dim ownerSymb As VBSymbol = refSymb
      If refSymb.IsKindOf(SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then ownerSymb = refSymb.ParentSymbol
      If Not pendingSymbols.Contains(ownerSymb) Then
        result = ownerSymb.IsReferenced(True, pendingSymbols)
        If result Then Exit For
      End If
    Next
    pendingSymbols.Pop()
    Return result
  End Function

  ''' <summary>
  ''' Returns True when this parameter is assigned inside its method
  ''' </summary>
  Public Function IsAssigned(Optional ByRef isOutParam As Boolean = False) As Boolean
    ' isOutParam is in/out: callers pass True to test whether the parameter could be an out
    ' parameter. The analysis clears it when the parameter is read, assigned only conditionally,
    ' or when the method can exit or raise errors before the assignment.
    Return IsAssigned(Nothing, isOutParam)
  End Function

  Friend Function IsAssigned(pendingSymbols As Stack(Of VBSymbol), ByRef isOutParam As Boolean) As Boolean
    If Kind <> SymbolKind.Parameter Then Return False
    ' Any referenced symbol proves assignment, unless out-parameter status is being tested.
    If ReferencedSymbols IsNot Nothing AndAlso ReferencedSymbols.Count > 0 AndAlso Not isOutParam Then Return True

    Dim methodSymb As VBSymbol = ParentSymbol
    ' Without an owning method, or when the method's parent is flagged MissingAs, the parameter is
    ' assumed assigned.
    If methodSymb Is Nothing Then Return True
    If methodSymb.ParentSymbol IsNot Nothing AndAlso methodSymb.ParentSymbol.TestModifiers(SymbolModifiers.MissingAs) Then Return True
    If methodSymb.IsDeclare() Then
      ' For Declares, only ByVal non-String parameters count as unassigned.
      Return Not (TestModifiers(SymbolModifiers.ByVal) AndAlso TypeName <> "String")
    End If
    ' External methods assign exactly their ByRef parameters.
    If methodSymb.IsExternal() Then Return IsByrefParameter()
    If methodSymb.Statement Is Nothing Then Return False

    Dim prjItem As VBProjectItem = methodSymb.Statement.ProjectItem
    Dim isUDT As Boolean = TypeSymbol IsNot Nothing AndAlso TypeSymbol.Kind = SymbolKind.Type
    Dim info As New IsAssignedInfo()
    ' Scans the method's statements after its declaration and stops at its End statement.
    For i As Integer = methodSymb.Statement.StatementIndex + 1 To prjItem.Statements.Count - 1
      Dim stat As VBStatement = prjItem.Statements(i)
      If IsAnyOf(stat.Keyword, "end sub", "end function", "end property") Then Return False
      If IsAssigned(stat, pendingSymbols, isOutParam, info) Then Return True
    Next
    Return False
  End Function

  Friend Function IsAssigned(stat As VBStatement, pendingSymbols As Stack(Of VBSymbol), ByRef isOutParam As Boolean, Optional info As IsAssignedInfo = Nothing) As Boolean
    If info Is Nothing Then info = New IsAssignedInfo()

    Select Case stat.Keyword
      Case "let", "let§", "set"
        ' Assignments not parsed into two arguments fall back to a whole-word text search.
        If Not stat.HasArguments OrElse stat.Arguments.Count <> 2 Then
          If FoundInText(stat.CodeText) Then
            isOutParam = False
            Return True
          End If
        ElseIf stat.Arguments(0).Symbol.IsSameSymbol(Me) OrElse (Regex.IsMatch(stat.CodeText, "^Mid\$?\(") AndAlso stat.Arguments(0).Operands(0).Symbol.IsSameSymbol(Me)) Then
          If info.InsideConditionalCode() Then isOutParam = False
          If TestModifiers(SymbolModifiers.ParamArray) OrElse Not stat.Arguments(0).Symbol.IsArray() OrElse stat.Arguments(0).Operands.Count = 0 Then
            ' If the right side also mentions the parameter, it is read before being assigned and
            ' cannot be an out parameter.
            If isOutParam AndAlso FoundInText(stat.CodeText.Substring(stat.CodeText.IndexOf("="c))) Then isOutParam = False
            Return True
          End If
        ElseIf IsPassedToByrefParameter(stat.Arguments(1).GetRightmostOperand(), pendingSymbols, Nothing, isOutParam) Then
          Return True
        End If
      Case "redim", "redim preserve"
        For Each arg As VBArgument In stat.Arguments
          ' ReDim, Erase, Input and Get targets count as assignments but clear out-parameter
          ' status.
          If arg.Operands(0).Symbol.IsSameSymbol(Me) Then
            isOutParam = False
            Return True
          End If
        Next
      Case "erase"
        For Each arg As VBArgument In stat.Arguments
          If arg.Symbol.IsSameSymbol(Me) Then
            isOutParam = False
            Return True
          End If
        Next
      Case "input", "line input"
        For argIndex As Integer = 1 To stat.Arguments.Count - 1
          If stat.Arguments(argIndex).Symbol.IsSameSymbol(Me) Then
            isOutParam = False
            Return True
          End If
        Next
      Case "get"
        If stat.Arguments(0).Operands.Count >= 2 AndAlso stat.Arguments(0).Operands(1).Symbol.IsSameSymbol(Me) Then
          isOutParam = False
          Return True
        End If
      Case "call", "call§"
        If Not stat.HasArguments OrElse stat.Arguments.Count = 0 Then
          If FoundInText(stat.CodeText) Then
            isOutParam = False
            Return True
          End If
        Else
          Dim callingSymbol As VBSymbol = Nothing
          Dim ownerArg As VBArgument = Nothing
          ' The rightmost operand is the called method, and its owner, if any, is the calling
          ' symbol used for late-binding checks.
          Dim methodArg As VBArgument = stat.Arguments(0).GetRightmostOperand(ownerArg)
          If ownerArg IsNot Nothing Then callingSymbol = ownerArg.Symbol
          If IsPassedToByrefParameter(methodArg, pendingSymbols, callingSymbol, isOutParam) Then
            If info.InsideConditionalCode() Then isOutParam = False
            Return True
          End If
        End If
        ' Raising errors, exiting and error handling all rule out out-parameter treatment.
        If stat.CodeText.Contains("Err.Raise") Then isOutParam = False
      Case "exit sub", "exit function", "exit property"
        isOutParam = False
      Case "error", "on error"
        isOutParam = False
      Case Else
        If stat.HasArguments Then
          For Each arg As VBArgument In stat.Arguments
            If IsPassedToByrefParameter(arg, pendingSymbols, Nothing, isOutParam) Then
              If info.InsideConditionalCode() Then isOutParam = False
              Return True
            End If
          Next
        End If
    End Select

    ' keep track of conditional blocks
    If Not info.InsideSingleLineif Then
      ' Nesting counters tell later matches whether they lie inside conditional code; a
      ' single-line If body lasts until the statement delimiter is a line break.
      Select Case stat.Keyword
        Case "if"
          If Not info.InsideSingleLineif Then info.IfLevel += 1
        Case "if§"
          info.InsideSingleLineif = True
        Case "end if"
          If Not info.InsideSingleLineif Then info.IfLevel -= 1
        Case "for", "for each", "do while", "do until", "while"
          info.LoopLevel += 1
        Case "next", "loop", "loop while", "loop until", "wend"
          info.LoopLevel -= 1
        Case "select case"
          info.SelectLevel += 1
        Case "end select"
          info.SelectLevel -= 1
      End Select
    ElseIf stat.Delimiter = vbCrLf Then
      info.InsideSingleLineif = False
    End If
    Return False
  End Function

  Private Function IsPassedToByrefParameter(argMethod As VBArgument, pendingSymbols As Stack(Of VBSymbol), Optional callingSymbol As VBSymbol = Nothing, Optional ByRef isOutParam As Boolean = False) As Boolean
    ' A symbol already being analyzed returns False to stop recursion.
    If pendingSymbols IsNot Nothing AndAlso pendingSymbols.Contains(Me) Then Return False
    Dim methodSymb As VBSymbol = argMethod.Symbol
    If methodSymb Is Nothing Then Return False

    ' For non-method expressions, the operands are searched recursively, and a plain read of this
    ' symbol clears out-parameter status.
    If Not methodSymb.IsMethod(True) Then
      For Each operand As VBArgument In argMethod.Operands
        If IsPassedToByrefParameter(operand, pendingSymbols, Nothing, isOutParam) Then Return True
      Next
      If methodSymb.IsSameSymbol(Me) Then isOutParam = False
      Return False
    End If

    For i As Integer = 0 To argMethod.Operands.Count - 1
      Dim operand As VBArgument = argMethod.Operands(i)
      Dim paramIndex As Integer = -1
      If operand.Symbol Is Nothing Then Continue For
      If operand.Symbol.IsSameSymbol(Me) Then
        ' Positional arguments use their position, and named ones (:=) use the callee's parameter
        ' index; indexed array elements do not count as passing the whole parameter.
        If Not IsArray() OrElse operand.Operands.Count <= 0 Then paramIndex = i
      ElseIf operand.Symbol.Name = ":=" AndAlso operand.Operands(1).Symbol.IsSameSymbol(Me) Then
        If Not IsArray() OrElse operand.Operands(1).Operands.Count <= 0 Then
          Dim paramName As String = operand.Operands(0).Symbol.Name
          paramIndex = methodSymb.GetParameterIndex(paramName)
        End If
      End If

      If paramIndex >= 0 Then
        If methodSymb.IsLateBoundMethod() Then
          isOutParam = False
          Return argMethod.Symbol.IsLateBoundByrefParameter(methodSymb.Name, i, callingSymbol)
        End If
        If paramIndex < methodSymb.ParametersCount Then
          Dim param As VBSymbol = methodSymb.Parameters(paramIndex)
          ' A ByRef callee parameter counts only when the callee assigns it. This symbol is pushed
          ' for the nested analysis and always popped afterwards.
          If param.IsByrefParameter() Then
            Try
              If pendingSymbols Is Nothing Then pendingSymbols = New Stack(Of VBSymbol)()
              pendingSymbols.Push(Me)
              If param.IsAssigned(pendingSymbols, isOutParam) Then Return True
            Finally
              pendingSymbols.Pop()
            End Try
          ElseIf argMethod.Symbol.IsDeclare() Then
            isOutParam = False
            If Not TranslateHelpers.UseCSharp AndAlso param.TypeName = "String" Then Return True
          Else
            isOutParam = False
          End If
        End If
      End If

      ' Nested calls inside the argument are searched too.
      If IsPassedToByrefParameter(operand, pendingSymbols, Nothing, isOutParam) Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Returns True when this parameter can be rendered as ByVal
  ''' </summary>
  Public Function RendersAsByVal(Optional ByRef canUseByval As Boolean = False, Optional ByRef isOutParam As Boolean = False) As Boolean
    If Kind <> SymbolKind.Parameter Then Return False
    ' Explicit ByVal and ParamArray parameters always render ByVal.
    If TestModifiers(SymbolModifiers.ByVal) OrElse TestModifiers(SymbolModifiers.ParamArray) Then
      isOutParam = False
      Return True
    End If

    Dim methodSymb As VBSymbol = ParentSymbol
    ' Parameters of properties, Declares, and implicitly referenced or callback methods keep
    ' ByRef.
    If Not methodSymb.IsMethod(False) OrElse methodSymb.IsImplicitlyReferenced() OrElse methodSymb.TestModifiers(SymbolModifiers.HasCallbackParameters) Then
      isOutParam = False
      Return False
    End If
    ' External Out parameters are reported as out, and external ByRef ones stay ByRef.
    If methodSymb.IsExternal() AndAlso TestModifiers(SymbolModifiers.Out) Then
      isOutParam = True
      Return False
    End If
    If methodSymb.IsExternal() AndAlso TestModifiers(SymbolModifiers.ByRef) Then
      isOutParam = False
      Return False
    End If
    ' Parameters of default members render ByVal.
    If methodSymb.IsMethodOrProperty() AndAlso methodSymb.IsDefaultMember(False) Then
      isOutParam = False
      Return True
    End If
    ' Public methods of items rendered as interfaces keep their signature.
    If methodSymb.IsPublic() AndAlso methodSymb.ParentSymbol IsNot Nothing AndAlso TypeOf methodSymb.ParentSymbol.Value Is VBProjectItem Then
      Dim prjItem As VBProjectItem = methodSymb.ParentSymbol.GetProjectItem()
      If prjItem IsNot Nothing Then
        If prjItem.RenderMode = ClassRenderMode.ClassAndInterface OrElse prjItem.RenderMode = ClassRenderMode.Interface Then
          isOutParam = False
          Return False
        End If
      End If
    End If

    ' Assigned parameters stay ByRef, and so do UDT parameters.
    If IsAssigned(isOutParam) Then Return False
    isOutParam = False
    If TypeSymbol IsNot Nothing AndAlso TypeSymbol.Kind = SymbolKind.Type Then Return False

    canUseByval = True
    Dim defaultMode As ThreeValueMode = IIF(Not TranslateHelpers.UseCSharp, ThreeValueMode.No, ThreeValueMode.Force)
    Select Case GetEnumPragma("usebyval", defaultMode)
      Case ThreeValueMode.No : Return False
      Case ThreeValueMode.Yes : Return Not TestModifiers(SymbolModifiers.ByRef)
      Case ThreeValueMode.Force : Return True
      Case Else : Return False
    End Select
  End Function

  ''' <summary>
  ''' Returns True when this optional parameter can be rendered as Optional
  ''' </summary>
  Public Function RenderAsOptionalParameter(Optional testingOptionalValues As Boolean = False) As Boolean
    ' testingOptionalValues skips the rendering checks.
    If Not IsOptionalParameter() Then Return False
    If testingOptionalValues Then Return True
    If ParentSymbol.IsNonDefaultPropertyWithParameters() AndAlso Not ParentSymbol.TestModifiers(SymbolModifiers.ReadOnly) Then Return False
    If Not RendersAsByVal() Then Return False
    If IsScalarDate() Then Return False
    If GetCSharpOption("OverloadsForOptional") Then Return False

    ' all following parameters must be rendered as optional too
    Dim methodSymb As VBSymbol = ParentSymbol
    ' All parameters after this one must also render ByVal, be Optional and not be scalar Dates,
    ' because an optional parameter cannot precede a required one.
    For i As Integer = methodSymb.ParametersCount - 1 To 0 Step -1
      If methodSymb.Parameters(i) Is Me Then Exit For
      Dim param As VBSymbol = methodSymb.Parameters(i)
      If Not param.RendersAsByVal() OrElse param.IsScalarDate() Then Return False
      If Not param.TestModifiers(SymbolModifiers.Optional) Then Return False
    Next
    Return True
  End Function

  Private Function FoundInText(text As String) As Boolean
    ' Whole-word, case-insensitive search for the name.
    Return Regex.IsMatch(text, "\b" & Name & "\b", RegexOptions.IgnoreCase)
  End Function

#End Region

#Region "Utility methods"

  ''' <summary>
  ''' Tracks nesting for IsAssigned; any open If, Select, loop or single-line If makes the current
  ''' code conditional.
  ''' </summary>
  Friend Class IsAssignedInfo
    Public IfLevel As Integer
    Public SelectLevel As Integer
    Public LoopLevel As Integer
    Public InsideSingleLineif As Boolean

    Public Function InsideConditionalCode() As Boolean
      Return (Me.IfLevel > 0 OrElse Me.SelectLevel > 0 OrElse Me.LoopLevel > 0 OrElse Me.InsideSingleLineif)
    End Function
  End Class

#End Region

#Region "Static helpers"

  ''' <summary>
  ''' Returns the keyword with a trailing space, or an empty string for None; C# output uses
  ''' GetScopeTextCS.
  ''' </summary>
  Public Shared Function GetScopeText(scope As SymbolScope) As String
    If TranslateHelpers.UseCSharp Then Return GetScopeTextCS(scope)
    Select Case scope
      Case SymbolScope.Public : Return "Public "
      Case SymbolScope.Friend : Return "Friend "
      Case SymbolScope.Private : Return "Private "
      Case Else : Return ""
    End Select
  End Function

  Private Shared Function GetScopeTextCS(scope As SymbolScope) As String
    Select Case scope
      Case SymbolScope.Public : Return "public "
      ' Friend corresponds to internal in C#.
      Case SymbolScope.Friend : Return "internal "
      Case SymbolScope.Private : Return "private "
      Case Else : Return ""
    End Select
  End Function

  Public Shared Function ParseScope(text As String) As SymbolScope
    ' Unknown or empty text gives None.
    Select Case text.Trim.ToLower()
      Case "public" : Return SymbolScope.Public
      Case "friend" : Return SymbolScope.Friend
      Case "private" : Return SymbolScope.Private
      Case Else : Return SymbolScope.None
    End Select
  End Function

  ''' <summary>
  ''' Public beats Friend, which beats anything else; ties go to symb1, and a Nothing argument
  ''' yields the other one.
  ''' </summary>
  Public Shared Function HigherVisibilitySymbol(symb1 As VBSymbol, symb2 As VBSymbol) As VBSymbol
    If symb1 Is Nothing Then Return symb2
    If symb2 Is Nothing Then Return symb1
    If symb1.Scope = SymbolScope.Public Then Return symb1
    If symb2.Scope = SymbolScope.Public Then Return symb2
    If symb1.Scope = SymbolScope.Friend Then Return symb1
    If symb2.Scope = SymbolScope.Friend Then Return symb2
    Return symb1
  End Function

  Public Shared Function HigherVisibilityScope(scope1 As SymbolScope, scope2 As SymbolScope) As SymbolScope
    ' None yields the other scope, so None never wins over an explicit scope.
    If scope1 = SymbolScope.None Then Return scope2
    If scope2 = SymbolScope.None Then Return scope1
    If scope1 = SymbolScope.Public OrElse scope2 = SymbolScope.Public Then Return SymbolScope.Public
    If scope1 = SymbolScope.Friend OrElse scope2 = SymbolScope.Friend Then Return SymbolScope.Friend
    Return SymbolScope.Private
  End Function

  ''' <summary>
  ''' Returns True for type names that require late binding at runtime
  ''' </summary>
  Public Shared Function TypeSupportsLateBinding(typeName As String) As Boolean
    Return IsAnyOf(typeName, "Object", "Variant", "Form", "MDIForm", "Control", "VB6Variant")
  End Function

  Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
    ' MemberwiseClone makes a shallow copy, so both symbols share reference fields such as the
    ' Symbols collection and ReferencingSymbols.
    Return Me.MemberwiseClone()
  End Function

  ''' <summary>
  ''' Retrieves the value of a constant field.
  ''' </summary>
  Public Shared Function GetConstantValue(fi As FieldInfo, fieldType As Type) As Object
    Try
      ' Reads a static field. When that fails, the type's empty value is returned: 0 converted to
      ' numeric types, a default Date, an empty string, or Nothing for other types.
      Return fi.GetValue(Nothing)
    Catch ex As Exception
      Select Case fieldType.FullName
        Case "System.Byte", "System.Int16", "System.Int32", "System.Single", "System.Double", "System.Decimal"
          Return Convert.ChangeType(0, fieldType)
        Case "System.DateTime"
          Return New Date
        Case "System.String"
          Return ""
        Case Else
          Return Nothing
      End Select
    End Try
  End Function

#End Region

End Class
