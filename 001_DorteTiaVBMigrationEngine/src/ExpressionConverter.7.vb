Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports System.Drawing
Imports System.Text.RegularExpressions

Partial Public Class ExpressionConverter

#Region "Properties"

#End Region

#Region "Public Expression Methods"

    ''' <summary>
    ''' Converts an argument tree into VB.NET text by recursing into its operands. Every call
    ''' pushes mainArg and pops it before returning. wrapperMethodName is passed ByRef so a
    ''' member conversion can ask the enclosing "." to wrap the whole expression.
    ''' </summary>
    Public Function ConvertArgument(mainArg As VBArgument, Optional argKind As ArgumentKind = ArgumentKind.Scalar, Optional ByRef wrapperMethodName As String = Nothing, Optional baseArg As VBArgument = Nothing) As String

        ' translate default properties in additional expressions (like For text1 = 1 to Text1.Count)
        If mainArg.Symbol.Name = "CVar" AndAlso mainArg.Operands.Count = 1 Then
            ' CVar(Obj) in VB6 matches the VB.NET compiler 
            ' (it always assumes the lowest default property). Thus we need
            ' to convert this expression into Obj only!
            Dim paramArg = mainArg.Operands(0)
            ' Only forms and controls whose assumed type differs from their declared type are
            ' unwrapped. This return happens before the Push, so the stack is untouched.
            If paramArg.Symbol.TypeSymbol IsNot Nothing Then
                If IsAnyOf(paramArg.Symbol.TypeSymbol.FullName, {"VB.Form", "VB.MDIForm", "VB.Control"}) Then
                    If paramArg.Symbol.EvalAssumedTypeSymbol(ProjectItem) IsNot paramArg.Symbol.TypeSymbol Then
                        ' in this case paramArg has no default property
                        Return ConvertArgument(paramArg, argKind, wrapperMethodName, baseArg)
                    End If
                End If
            End If
        End If
        ' The C# path returns before the Push, so only the VB path below uses ArgumentStack.
        If TranslateHelpers.UseCSharp Then Return ConvertArgumentCS(mainArg, argKind, wrapperMethodName, baseArg)

        Dim currentSymbol As VBSymbol = ProjectItem.PeekSymbol()    ' i.e. a method or a class variable or such
        Dim prevArg As VBArgument = Nothing
        ' Before the Push, the top of the stack is the enclosing argument. prevArg is Nothing
        ' for a top-level expression and tells whether this argument is the right side of a
        ' "." or an argument of a call.
        If ArgumentStack.Count > 0 Then prevArg = ArgumentStack.Peek()
        ArgumentStack.Push(mainArg)

        Dim mainSymbol As VBSymbol = mainArg.Symbol

        Dim mainText As String = ""
        If mainSymbol.IsKindOf(SymbolKind.Literal, SymbolKind.Const) Then

            ' this is a literal or a constant
            mainText = IIF(mainSymbol.Kind = SymbolKind.Literal, mainSymbol.Name, mainSymbol.NetName)
            mainText = ConvertLiteralText(mainText)

            If mainSymbol.Kind = SymbolKind.Const Then
                ' Constants get a prefix when the same name exists in more than one place.
                mainText = ProjectItemPrefixToSolveTypeAmbiguity(mainSymbol) & mainText
            End If

        ElseIf mainSymbol.Kind = SymbolKind.Label Then
            mainText = mainSymbol.NetName

        ElseIf mainSymbol.Kind = SymbolKind.WithOperator Then
            mainText = ""

        ElseIf mainSymbol.Kind = SymbolKind.EnumItem Then
            ' enumeration constant, get type
            mainText = TranslateHelpers.RenameEnum(mainSymbol.NetName)
            ' Inside its own enum, an item is written without the type prefix.
            If currentSymbol IsNot mainSymbol.ParentSymbol Then

                ' translate enum reference from existing code.
                ' (translated enums use direct reference w/o the type prefix)
                ' check VB6MappedTypes
                Dim enumType As System.Type = TryCast(mainSymbol.ParentSymbol.Value, System.Type)
                If enumType IsNot Nothing Then

                    Dim translateAttr As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(enumType)
                    If translateAttr IsNot Nothing AndAlso translateAttr.EnumMappingType IsNot Nothing Then
                        ' convert to new enum
                        Dim value As Object = CInt([Enum].Parse(enumType, mainSymbol.Name))
                        Dim name As String = [Enum].GetName(translateAttr.EnumMappingType, value)
                        ' This early return skips the Pop at the end of the function, so the
                        ' pushed argument must be removed here. Any new return added after the
                        ' Push needs the same Pop.
                        ArgumentStack.Pop()
                        If name IsNot Nothing Then
                            Return FormatCode("§0.§1", TranslateNetType(translateAttr.EnumMappingType), name)
                        Else
                            Return FormatCode("CType(§0, §1)", value, TranslateNetType(translateAttr.EnumMappingType))
                        End If
                    End If
                End If

                Dim symb As VBSymbol = mainSymbol.ParentSymbol
                Dim enumTypeName As String = symb.NetName

                ' get the symbol for the enum
                Dim useParentName As Boolean = True
                ' An enum with this modifier and declared in another item is qualified with
                ' that item's name, and ConvertSymbolType is then not used.
                If symb.TestModifiers(SymbolModifiers.ByrefString) Then
                    Dim itemSymbol As VBSymbol = mainSymbol.GetProjectItemSymbol
                    If itemSymbol IsNot ProjectItem.Symbol Then
                        ' not within the local class, write fully qualified name
                        enumTypeName = FormatCode("§0.§1", itemSymbol.NetName, enumTypeName)
                        useParentName = False
                    End If
                End If

                ' check if the symbol is in the same project...
                If Not mainSymbol.IsInProject(Project) Then
                    ' no, write fully qualified enum name
                    enumTypeName = FormatCode("§0.§1", mainSymbol.GetProjectSymbol.NetName, enumTypeName)
                    ' A project-qualified enum name that has an entry in VB6MappedTypes is
                    ' replaced by the mapped name.
                    If VB6MappedTypes.ContainsKey(enumTypeName) Then
                        enumTypeName = VB6MappedTypes(enumTypeName)
                    End If

                End If

                ' add the enum name
                If useParentName Then
                    ' This replaces any project-qualified or mapped name built above. The
                    ' qualified form survives only when useParentName was cleared by the
                    ' nested-enum check.
                    enumTypeName = CodeGenerator.ConvertSymbolType(mainSymbol.ParentSymbol, True)
                End If
                mainText = enumTypeName & "." & mainText
            End If

        ElseIf mainSymbol.Kind = SymbolKind.PrimitiveType Then
            If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
            mainText = mainSymbol.NetName

        ElseIf mainSymbol.IsKindOf(SymbolKind.Class, SymbolKind.Type, SymbolKind.Module, SymbolKind.Enum) Then
            ' do not add the name here
            If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
            mainText = ConvertTypeArgument(mainArg)

        ElseIf mainSymbol.IsKindOf(SymbolKind.PrjReference, SymbolKind.Project) Then
            If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
            mainText = mainSymbol.NetName

        ElseIf mainSymbol.Kind = SymbolKind.UnaryOperator Then
            Dim opArg As VBArgument = mainArg.Operands(0)
            Dim opName As String = mainSymbol.Name
            Select Case opName
                Case "new"
                    mainText = FormatCode("New §0()", ConvertTypeArgument(opArg, True))
                    ' fonts require a special handling
                    If opArg.Symbol.IsGdiFont(True) Then
                        mainText = "New Font(""Arial"", 8)"
                    End If
                Case "addressof"
                    mainText = FormatCode("AddressOf §0", ConvertArgument(opArg, ArgumentKind.Method))
                    ' #1879 ignore addressof in internal code!
                    If Not prevArg.Symbol.IsDeclare Then
                        CodeGenerator.AppendWarning(VB6WarningID.OperatorNotSupported)
                    End If
                Case "+§", "-§"
                    ' 29-09-13: #1534 [+ AndAlso Not IsCallStatement()] affects Print #1, - 1 .. +1 cases
                    mainText = FormatCode("§0§1", ConvertKeyword(opName), ConvertArgument(opArg, ArgumentKind.Scalar))
                Case "byval"
                    ' add nothing
                    mainText = ConvertArgument(opArg, ArgumentKind.Scalar)
                Case "("
                    ' add parenthesis
                    mainText = EmbedInParenthesis(ConvertArgument(opArg, ArgumentKind.OpLeft))
                Case "not"
                    ' "Not (a Is b)" is written as "a IsNot b" unless DisableIsNot is set.
                    If opArg.Symbol.Name = "is" AndAlso opArg.Operands.Count = 2 AndAlso Not DisableIsNot Then
                        mainText = ConvertIsArguments("IsNot", opArg.Operands(0), opArg.Operands(1))
                    Else
                        mainText = FormatCode("Not §0", ConvertArgument(opArg, ArgumentKind.Scalar))
                    End If
                Case Else
                    mainText = FormatCode("§0 §1", ConvertKeyword(opName), ConvertArgument(opArg, ArgumentKind.Scalar))
            End Select

        ElseIf mainSymbol.Name = "." Then

            '-----------------------------------------------------------------------------
            ' Member Argument - left operand is the object, right operand is the member
            '-----------------------------------------------------------------------------

            Dim opLeft As VBArgument = mainArg.Operands(0)
            Dim opRight As VBArgument = mainArg.Operands(1)

            ' get the type of the symbol on the left-hand: ObjName.MemberName
            Dim objSymbol As VBSymbol = opLeft.Symbol
            ' An empty-named literal on the left is the implicit object of a leading dot, and
            ' nothing is written for it. mainText then stays empty, which the wrapper step
            ' below handles.
            If objSymbol.Name <> "" OrElse objSymbol.Kind <> SymbolKind.Literal Then
                ' convert the object name
                mainText = ConvertArgument(opLeft, ArgumentKind.OpLeft)

                If objSymbol.IsVB6Variant Then
                    ' see comments in AppendValueSuffix in WriteMemberArgument
                    AppendValueSuffix(mainText)  ' #929

                ElseIf mainText = "MyBase" AndAlso ProjectItem.RendersAsUserControl AndAlso
                    opRight.Symbol IsNot Nothing Then

                    ' do not add MyBase when accessing a Control, Constituent or Contained Control
                    Dim testSymbol As VBSymbol = opRight.Symbol
                    ' For a chained member, the symbol tested is the leftmost symbol of the
                    ' right side.
                    If testSymbol.Name = "." Then testSymbol = opRight.Operands(0).Symbol
                    If testSymbol.ParentSymbol Is Nothing OrElse testSymbol.Kind = SymbolKind.Component Then
                        ' convert instead MyBase to Me and return it
                        ' if we define a non-default constructor for the base class,
                        ' it won't be able to see the inherited control (#1863)
                        mainText = "Me"
                    End If
                End If
            End If

            ' Inside a With block, the object's type comes from the rightmost operand of the
            ' With expression.
            If objSymbol.Kind = SymbolKind.WithOperator Then
                ' change objSymbol with the right-most operand
                objSymbol = opLeft.GetRightmostOperand().Symbol
            End If

            ' check if this is a GdiFont or StdPicture object...
            If objSymbol.IsGdiFont(False) AndAlso opRight.Symbol.Kind = SymbolKind.Property AndAlso
                EqualStrings(opRight.Symbol.Name, "Weight") Then

                ' No member text is built in these branches. mainText holds only the object,
                ' which is later wrapped, as in "GetFontWeight6(obj)".
                wrapperMethodName = "GetFontWeight6"

            ElseIf objSymbol.IsStdPicture AndAlso opRight.Symbol.Kind = SymbolKind.Property AndAlso
                EqualStrings(opRight.Symbol.Name, "Type") Then

                wrapperMethodName = "GetPictureType6"
            ElseIf objSymbol.IsStdPicture AndAlso opRight.Symbol.Kind = SymbolKind.Property AndAlso
                EqualStrings(opRight.Symbol.Name, "Handle") AndAlso
                objSymbol.NetType IsNot GetType(Icon) Then

                wrapperMethodName = "GetPictureHandle6"
            Else

                ' convert the rightmost part
                Dim memberText As String = ConvertArgument(opRight, argKind, wrapperMethodName, opLeft)
                ' The default-member wrapper is removed from the member text here and put back
                ' at the end, so that the wrapper covers the whole "object.member" expression
                ' and not just the member.
                Dim hasDefaultMemberArgument As Boolean = (GetDefaultMemberArgument(memberText) IsNot Nothing)
                If hasDefaultMemberArgument Then
                    memberText = UnwrapGetDefaultMember(memberText)  ' #704
                ElseIf memberText.Contains("(") AndAlso mainArg.Operands(0).Symbol.Kind <> SymbolKind.WithOperator AndAlso
                    Not mainArg.Operands(0).Symbol.TestModifiers(SymbolModifiers.ReturnVariable) AndAlso
                    Not mainArg.Operands(0).Symbol.MustPreserveAssignmentKind Then

                    ' remove parameters if they coincide with default member args (unless it's the withobject)
                    If mainArg.Operands(0).Symbol.ParametersCount <= 0 OrElse Not mainArg.Operands(0).Symbol.Parameters(0).IsOptionalParameter Then
                        ' test if the name w/o params equals the object name, and if
                        ' the object is a default property. In this case, we can just invoke
                        ' the default property (#801)
                        Dim pos As Integer = memberText.IndexOf("(")
                        ' When the member name before "(" is the object's default property,
                        ' only the argument list is kept. For example "Item(0)" is reduced to
                        ' "(0)", which is then appended directly to the object text.
                        Dim defaultSymb As VBSymbol = objSymbol.GetDefaultSymbol(ProjectItem)
                        If defaultSymb IsNot Nothing AndAlso
                            EqualStrings(defaultSymb.Name, memberText.Substring(0, pos)) AndAlso defaultSymb.IsDefaultProperty Then
                            ' if the default property is called with Item(0), then reduce it to (0) only (#929) []
                            memberText = memberText.Substring(pos)
                        End If
                    End If
                End If

                ' convert unknown expressions enclosed in brackets to be VB.NET compatible (#885)
                If memberText.StartsWith("[") Then
                    ' Only a leading bracketed word is unwrapped, for example "[Foo].Bar"
                    ' becomes "Foo.Bar". Bracketed names containing non-word characters are
                    ' left unchanged.
                    memberText = Regex.Replace(memberText, "^\[(?<arg>\w+)\]", "${arg}")
                End If

                ' check for special collections
                If IsAnyOf(objSymbol.GetNetTypeName(), {GetType(VB6CollectionVariant).Name}) AndAlso
                        opRight.Symbol.Name = "." AndAlso opRight.Operands(0).Symbol.IsDefaultProperty Then
                    ' replace the default property ".Item" in memberText with ".Value"
                    Dim memberTokens() As String = GetTokens(memberText)
                    ' Only the first "." token is replaced, so the default property access
                    ' goes through Value. For example "Item.Name" becomes "Item.Value.Name".
                    ' If no period is found, the tokens are joined back unchanged.
                    Dim pos As Integer = FindToken(memberTokens, 0, ".")
                    If pos >= 0 Then memberTokens(pos) = ".Value."
                    memberText = String.Join("", memberTokens)
                End If

                ' concatenate everything
                If Not memberText.StartsWith("(") Then
                    mainText = mainText & "."
                    If memberText.StartsWith("CObj(") Then
                        mainText = "CObj(" & mainText
                        memberText = memberText.Substring(5)
                    End If
                End If
                mainText = mainText & memberText

                ' reapply suffixes
                If hasDefaultMemberArgument Then
                    mainText = WrapGetDefaultMember(mainText)
                End If

                ' A member with an alias replaces the whole text, so the object prefix is
                ' dropped.
                If Not String.IsNullOrEmpty(opRight.Symbol.GetAliasName) Then
                    mainText = memberText ' #746
                End If

            End If


            ' translate Debug.Write
            If (mainText.StartsWith("Debug.Write(") OrElse mainText.StartsWith("Debug.WriteLine(")) AndAlso
                opRight.Operands.Count <> 1 Then
                mainText = Regex.Replace(mainText, "^Debug.Write(?<line>Line)?", "DebugPrint${line}6")
            End If

            ' convert recordset prefix
            mainText = ConvertDataRecordsetMember(mainText, objSymbol)

            ' check if the wrapper method needs to be used
            If Not String.IsNullOrEmpty(wrapperMethodName) AndAlso (prevArg Is Nothing OrElse prevArg.Symbol.Name <> ".") Then
                If mainText.Length = 0 Then
                    ' (this happens with '.Click without a With block)
                    mainText = ProjectItem.WithTextStack.Peek()
                End If
                mainText = FormatCode("§0(§1)", wrapperMethodName, mainText)
                wrapperMethodName = ""
            End If


            '-----------------------------------------------------------------------------
            '-----------------------------------------------------------------------------

        ElseIf mainSymbol.Kind = SymbolKind.BinaryOperator Then

            ' get operands
            Dim opLeft As VBArgument = mainArg.Operands(0)
            Dim opRight As VBArgument = mainArg.Operands(1)
            Dim opName As String = mainSymbol.Name
            Dim argLeftText As String = ""
            Dim argRightText As String = ""
            Select Case opName

                Case "typeof"

                    Dim leftOpText As String = ConvertArgument(opLeft, ArgumentKind.OpLeft)
                    ' let's evaluate the type immediately without an expected type
                    opRight.Symbol.EvalTypeSymbol(ProjectItem)
                    Dim format As String = "TypeOf §0 Is §1"
                    If opLeft.GetRightmostOperand().Symbol.IsVB6Variant Then
                        ' special handling for variant types
                        format = "IsTypeOf6(§0, GetType(§1))"
                    ElseIf opRight.Symbol.Kind = SymbolKind.Type Then
                        ' variable is of a user-defined type
                        format = "(§0.GetType() Is GetType(§1))"
                    ElseIf IsAnyOf(opRight.Symbol.NetName, {"Object"}) Then
                        ' The left text appears twice in this format, so the converted left
                        ' expression is evaluated twice.
                        format = "(Not TypeOf §0 Is String AndAlso Not §0.GetType().IsValueType)"
                    End If
                    ' we need to translate the sides of the operator explicitly
                    mainText = FormatCode(format, leftOpText, ConvertTypeArgument(opRight))

                Case "is"

                    mainText = ConvertIsArguments("Is", opLeft, opRight)

                Case "mod"

                    ' add conversion if necessary
                    argLeftText = ConvertArgument(opLeft)
                    argRightText = ConvertArgument(opRight)

                    ' Operands that are neither Integer, Long nor Variant are wrapped in CInt,
                    ' because VB6 Mod works on whole numbers. For example "x Mod 3" with a
                    ' Double x becomes "CInt(x) Mod 3".
                    If IsAnyOf(opLeft.GetTypeSymbol(ProjectItem).Name, {"Integer", "Long"}) OrElse
                        opLeft.Symbol.IsVB6Variant Then
                    Else
                        argLeftText = WrapArgumentText("CInt", argLeftText)
                    End If
                    If IsAnyOf(opRight.GetTypeSymbol(ProjectItem).Name, {"Integer", "Long"}) OrElse
                        opRight.Symbol.IsVB6Variant Then
                    Else
                        argRightText = WrapArgumentText("CInt", argRightText)
                    End If
                    WrapEnumIfWithVariant(argLeftText, argRightText, opLeft, opRight)

                    ' convert the argument, it returns a value
                    mainText = FormatCode("§0 Mod §1", argLeftText, argRightText)

                ' Both sides are forced to Boolean, so the result is true when their truth
                ' values are equal.
                Case "eqv"
                    ' special handling of "eqv"
                    mainText = FormatCode("(CBool(§0) = CBool(§1))",
                                     ConvertArgument(opLeft), ConvertArgument(opRight))

                ' Imp is true unless the left side is true and the right side is false. The
                ' parentheses make Not apply to the whole left expression.
                Case "imp"
                    ' special handling of "imp"
                    mainText = FormatCode("(Not (§0) Or §1)",
                                     ConvertArgument(opLeft), ConvertArgument(opRight))

                Case "and", "or"
                    ' add distinction for logical operators
                    If currentSymbol.GetBooleanPragma("logicalops") Then
                        opName = IIF(opName = "and", "andalso", "orelse")
                    End If
                    argLeftText = ConvertArgument(opLeft)
                    argRightText = ConvertArgument(opRight)
                    WrapEnumIfWithVariant(argLeftText, argRightText, opLeft, opRight)

                    ' convert the argument, it returns a value
                    mainText = FormatCode("§0 §1 §2", argLeftText, ConvertKeyword(opName), argRightText)

                Case Else
                    ' assignment operator must remove parentheses
                    argLeftText = ConvertAssignmentValue(ConvertArgument(opLeft), opLeft.Kind, opLeft, mainSymbol, opRight)
                    argRightText = ConvertAssignmentValue(ConvertArgument(opRight), opRight.Kind, opRight, mainSymbol, opLeft)
                    WrapEnumIfWithVariant(argLeftText, argRightText, opLeft, opRight)

                    ' convert the argument, it returns a value
                    mainText = FormatCode("§0 §1 §2", argLeftText, ConvertKeyword(opName), argRightText)

            End Select

            ' convert to CVar6 if requested (#938)
            If IsBooleanOperator(opName) AndAlso currentSymbol.GetChangeVariantToVB6VariantPragma IsNot Nothing Then
                If opLeft.IsLateBoundVariantMember(currentSymbol) OrElse opRight.IsLateBoundVariantMember(currentSymbol) Then
                    mainText = WrapArgumentText("CVar6", mainText)
                    GoTo ConvertSuffixes
                End If
            End If

            ' convert to CVar6 if requested (#1086)
            If argLeftText.Length > 0 AndAlso argRightText.Length > 0 AndAlso
                Not argLeftText.StartsWith("CVar6(") AndAlso Not argRightText.StartsWith("CVar6(") AndAlso
                currentSymbol.GetChangeVariantToVB6VariantPragma IsNot Nothing Then
                If opLeft.IsLateBoundVariantMember(currentSymbol) OrElse opRight.IsLateBoundVariantMember(currentSymbol) Then
                    mainText = WrapArgumentText("CVar6", mainText)
                End If
            End If

        Else

            ' it's a standard symbol like a constant, a variable or a method name
            If mainSymbol.IsKindOf(SymbolKind.ClassVar, SymbolKind.Component, SymbolKind.LocalVar, SymbolKind.Parameter,
                SymbolKind.TypeItem, SymbolKind.Event, SymbolKind.Function, SymbolKind.Sub,
                SymbolKind.Property) Then

                ' returns the name of the symbol
                mainText = mainSymbol.GetNetName(currentSymbol)

                ' let's evaluate the type in case it was missing
                mainSymbol.EvalTypeSymbol(ProjectItem)

                ' if this is member in the form, then remove the name
                Dim itemSymbol As VBSymbol = currentSymbol.GetProjectItemSymbol
                ' A form's own name becomes "Me" only when it is not the member side of a "."
                ' (baseArg is Nothing). The same rule applies to the DataEnvironment
                ' "_DefInstance" variable.
                If itemSymbol IsNot Nothing AndAlso itemSymbol.Kind = SymbolKind.Form AndAlso
                    mainSymbol.Name = itemSymbol.Name AndAlso mainSymbol.Kind = SymbolKind.ClassVar AndAlso
                    baseArg Is Nothing Then
                    CodeGenerator.AppendWarning(VB6WarningID.SelfReferenceOmitted, itemSymbol.Name)
                    mainText = "Me"
                ElseIf itemSymbol IsNot Nothing AndAlso itemSymbol.Kind = SymbolKind.DataEnvironment AndAlso
                    mainSymbol.Name = itemSymbol.Name & "_DefInstance" AndAlso mainSymbol.Kind = SymbolKind.ClassVar AndAlso
                    baseArg Is Nothing Then
                    CodeGenerator.AppendWarning(VB6WarningID.DataEnvironmentSelfReferenceOmitted, itemSymbol.Name)
                    mainText = "Me"
                Else

                    If itemSymbol IsNot Nothing AndAlso mainSymbol.Kind = SymbolKind.ClassVar AndAlso
                        (itemSymbol.Kind = SymbolKind.UserControl OrElse itemSymbol.Kind = SymbolKind.UserDocument OrElse
                        itemSymbol.Kind = SymbolKind.PropertyPage) Then
                        ' The name is compared with the kind name, for example "UserControl".
                        ' GoTo skips the warning and ambiguity prefix that would otherwise be
                        ' added.
                        If EqualStrings(mainSymbol.Name, itemSymbol.Kind.ToString) AndAlso baseArg Is Nothing Then
                            mainText = "MyBase"
                            GoTo AcceptMainText
                        End If
                    End If

                    ' check for warnings
                    If Project.SymbolWithWarnings.ContainsKey(mainSymbol) Then
                        ' do not issue the warning here if we are a Load Picture because this is handled in 
                        ' in ConvertRoomForFunction
                        If mainSymbol.Name <> "LoadPicture" OrElse mainArg.Operands.Count > 1 Then
                            CodeGenerator.AppendWarning(Project.SymbolWithWarnings(mainSymbol))
                        End If
                    ElseIf mainSymbol.IsKindOf(SymbolKind.ClassVar, SymbolKind.Component) Then
                        ' ensure that global class variables are addressed with GetInstance (during conversion!)
                        mainText = ProjectItemPrefixToSolveTypeAmbiguity(mainSymbol) & mainText
                    End If
                End If
AcceptMainText:

                ' wrap AutoNew call if necessary
                If mainSymbol.TestModifiers(SymbolModifiers.UseAutoNew) AndAlso mainSymbol.IsAutoInstancing AndAlso
                    Not mainSymbol.IsArray Then

                    mainText = WrapArgumentText("AutoNew6", mainText)
                End If

                ' strip namespace of class methods and properties if not within the same class/module
                If Not mainSymbol.IsMethodOrProperty Then
                    ' a class variable, don't add the 'Me.' prefix
                ElseIf mainSymbol.ParentSymbol Is Nothing Then
                    ' (this occured within incomplete code)
                ElseIf mainText.StartsWith("Math.") AndAlso
                    Project.GetProjectItemByName("Math") IsNot Nothing Then
                    ' avoid VB.NET System.Math class
                    mainText = "Global.System." & mainText
                ElseIf prevArg IsNot Nothing AndAlso prevArg.Symbol.Name = "." Then
                    ' (this happens with form.w.h)

                ElseIf mainSymbol.ParentSymbol.Kind = SymbolKind.Module Then

                    ' try to resolve using current project item
                    Dim foundSymbol As VBSymbol = ProjectItem.FindSymbol(mainText, Nothing, False)

                    ' The module name is added only when a lookup from the current item
                    ' resolves the name to a different symbol, which means the plain name
                    ' would bind to that other symbol. Outside the project, the result becomes
                    ' "Project.Module.Name".
                    If foundSymbol IsNot Nothing AndAlso foundSymbol IsNot mainSymbol Then
                        ' precede the module name before the symbol name
                        mainText = mainSymbol.ParentSymbol.NetName & "." & mainText

                        If Not mainSymbol.IsInProject(Project) Then
                            ' also precede the project name
                            mainText = mainSymbol.ParentSymbol.ParentSymbol.NetName & "." & mainText
                        End If
                    End If
                ElseIf mainSymbol.ParentSymbol.Kind = SymbolKind.Class AndAlso mainSymbol.ParentSymbol.IsGlobalClass Then
                    ' precede the namespace if not present (#1202)
                    Dim classItem As VBProjectItem = mainSymbol.ParentSymbol.GetProjectItem()
                    ' Members of a global class that is rendered as a module are qualified
                    ' with the project name.
                    If classItem IsNot Nothing AndAlso classItem.RenderMode = ClassRenderMode.Module Then
                        mainText = classItem.Project.NetName & "." & mainText
                    End If

                ElseIf ProjectItem.Kind = ProjectItemKind.UserControl AndAlso mainSymbol.Kind = SymbolKind.Property AndAlso
                    IsAnyOf(mainSymbol.Name, {"Width", "Height"}) Then
                    ' see issue #1044 - OK. in #1144
                    mainText = "MyBase." & mainText

                End If

                ' correct names with Math.** functions (6315SG021)
                If mainSymbol.Kind = SymbolKind.Function AndAlso mainSymbol.TestModifiers(SymbolModifiers.External) Then
                    ' VBA functions called with a Variant argument are written as their "6"
                    ' counterparts, for example "Int" becomes "Int6".
                    If IsAnyOf(mainSymbol.Name, {"Int", "Fix", "Val", "CallByName", "FormatNumber",
                            "FormatPercent", "FormatCurrency", "DatePart",
                            "DateAdd", "DateDiff"}) AndAlso
                        mainSymbol.ParentSymbol IsNot Nothing AndAlso
                        mainSymbol.ParentSymbol.FullName.StartsWith("VBA.") AndAlso
                        mainArg.IsVB6Variant Then
                        mainText = mainText & "6"
                    End If
                End If

                ' replace VBA references with VB references: VBA.ABC => VB.ABC
                ' (VB namespace exists within VB6Library, VBA namespace doesn't)
                ' (This happens in the runtime module and within external code)
                If mainText.StartsWith("VBA.") Then
                    ' Only the last name part is kept, so "VBA.Strings.Left" becomes "Left" or
                    ' "VB.Left", depending on whether a non-external symbol with that name is
                    ' found.
                    Dim nameParts() As String = mainText.Split("."c)
                    Dim lastName As String = nameParts(nameParts.Length - 1)
                    Dim testSymbol As VBSymbol = ProjectItem.FindSymbol(lastName, Nothing, False)
                    If testSymbol Is Nothing OrElse testSymbol.IsExternal Then
                        ' not found symbol. This seems to occur for legacy code only
                        mainText = lastName
                    Else
                        mainText = "VB." & lastName
                    End If
                End If

                ' translate name into DefList 
                Dim aliasName As String = mainSymbol.GetAliasName()
                ' A non-empty alias replaces everything built so far, including qualification
                ' prefixes, the AutoNew6 wrapper and the "6" suffix.
                If Not String.IsNullOrEmpty(aliasName) Then
                    mainText = aliasName
                End If

                ' convert parameters - they return a value
                If argKind <> ArgumentKind.Method Then
                    If mainSymbol.IsMethod(True) OrElse mainArg.Operands.Count > 0 Then
                        mainText = mainText & ConvertMethodArguments(mainArg, mainSymbol, baseArg)
                    End If
                End If

                ' check for VB.LoadRes and LoadResString methods
                If mainSymbol.IsFunction AndAlso mainSymbol.ParentSymbol IsNot Nothing AndAlso
                    mainSymbol.ParentSymbol.FullName = "VB.Global" AndAlso mainSymbol.Name.StartsWith("LoadRes") Then
                    mainText = ConvertResourceReference(mainText, mainSymbol, mainArg)
                End If

                ' wrap AutoNew call if necessary
                If mainSymbol.TestModifiers(SymbolModifiers.UseAutoNew) AndAlso mainSymbol.IsAutoInstancing AndAlso
                    mainSymbol.IsArray AndAlso mainArg.Operands.Count > 0 AndAlso
                    Not mainSymbol.TestModifiers(SymbolModifiers.UseVB6Array) Then

                    mainText = WrapArgumentText("AutoNew6", mainText)
                End If

            Else
                mainText = mainSymbol.NetName

                If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
            End If
        End If
ConvertSuffixes:

        ' after converting the whole expression use the type symbol in within the sub's body
        ' (we *need* the type of the right operand, b/c this returns the correct type in ExpressionConverter.ConvertAssignmentValue)
        Dim opRightmost As VBArgument = mainArg.GetRightmostOperand()
        Dim opRightmostSymbol As VBSymbol = opRightmost.Symbol
        ' The type is evaluated here for its side effect, and the result decides whether
        ' suffixes are added.
        Dim typeSymbol As VBSymbol = opRightmostSymbol.EvalTypeSymbol(ProjectItem)

        ' write parentheses and default property suffixes for optional parameters
        If argKind = ArgumentKind.Scalar AndAlso typeSymbol IsNot Nothing AndAlso
            opRightmostSymbol.ParentSymbol IsNot Nothing Then

            ' (don't add a trailing period to Zugriff.Text() in #883)
            ' (don't add .Value to the internal datatype in #894)
            If mainArg.Symbol.IsFixedString AndAlso
                (Not mainArg.Symbol.IsArray OrElse mainArg.Operands.Count > 0) Then

                AppendValueSuffix(mainText)

            ElseIf Not IsSpecialConstant(mainText) AndAlso Not opRightmostSymbol.IsScalar(True) AndAlso
                Not opRightmostSymbol.IsArray AndAlso opRightmostSymbol.Kind <> SymbolKind.Const AndAlso
                Not opRightmostSymbol.IsExternal AndAlso
                opRightmostSymbol.SupportsLateBinding Then

                ' The default-member handling applies only to symbols that are not functions
                ' or properties, or that take no parameters.
                If Not opRightmostSymbol.IsFunctionOrProperty OrElse opRightmostSymbol.ParametersCount = 0 Then

                    ' this is an optional parameter or property, check if the rightmost type is a Variant
                    ' let's evaluate the type immediately without an expected type
                    Dim testTypeName As String = opRightmostSymbol.EvalInferredTypeName(ProjectItem)
                    If IsAnyOf(testTypeName, {"Variant", "Object"}) AndAlso
                        GetDefaultMemberArgument(mainText) Is Nothing Then

                        ' add parenthesis and default member suffixes to a default method/property
                        If opRightmostSymbol.RequiresDefaultMemberSupport Then
                            ' get potential arguments like in List![x,y]
                            Dim pos As Integer = mainText.IndexOf("("c)
                            ' This turns "List(1, 2)" into "List, 1, 2" so the name and its
                            ' arguments become separate arguments of the default-member
                            ' wrapper. With a length of 10 and pos 4, Substring(5, 4) yields
                            ' "1, 2". pos > 0 requires a name before the parenthesis, and "()"
                            ' is left as is.
                            If pos > 0 AndAlso mainText.EndsWith(")") AndAlso Not mainText.EndsWith("()") Then
                                mainText = FormatCode("§0, §1",
                                                      mainText.Substring(0, pos), mainText.Substring(pos + 1, mainText.Length - 2 - pos))
                            End If
                            mainText = WrapGetDefaultMember(mainText)
                        Else
                            CheckMissingGetDefaultMember(opRightmostSymbol, mainText)
                        End If

                    End If
                End If
            End If

        End If
        ' This Pop matches the Push above, so the stack is balanced on the normal path.
        ArgumentStack.Pop()

        Return mainText
    End Function
#End Region

End Class
