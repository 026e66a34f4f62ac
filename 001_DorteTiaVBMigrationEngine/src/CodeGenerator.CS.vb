' Generates C# source text while migrating VB6 code. ConvertSymbolTypeCS turns a VB symbol into
' the C# type name used in declarations. ConvertAssignmentCS renders one VB assignment statement
' as a C# statement. It converts both sides with ConvertExpressionCS and sends literal values to
' ConvertLiteralAssignmentCS, which fits them to the target's VB type. It then rewrites the text
' for special targets such as Set on object properties, array and UDT copies, Mid assignment, font
' properties and default members. State shared across the partial class includes
' PendingIconWarning, which is cleared here once consumed, and the NeedGetDefaultMember and
' NeedSetDefaultMember sets.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

    ' Set when the currently processed item converted an Image to an Icon.

    ' Members which must be compiled to GetDefaultMember
    ' Members which must be compiled to SetDefaultMember

    Public Function ConvertSymbolTypeCS(symbol As VBSymbol, Optional symbolIsType As Boolean = False,
                                        Optional followsNewOperator As Boolean = False,
                                        Optional suppressAliasReplacement As Boolean = False,
                                        Optional useDynamicIfPossible As Boolean = False) As String
        Dim created As VBSymbol
        Dim typeSymbol As VBSymbol, typeName As String, ownerName As String
        Dim netType As Type
        Dim translateAttr As VB6TranslateAttribute, prj As VBProject
        Dim aliasName As String
        Dim renderMode As ClassRenderMode
        Dim len As String
        Dim objectNames As String

        typeSymbol = symbol
        ' A non-type symbol is a variable or member, so its declared type is evaluated. The
        ' enumerator member short-circuits to IEnumerator before that evaluation.
        If Not symbolIsType Then
            If ProjectItem.NewEnumMember = symbol.Name Then
                Return "IEnumerator"
            End If
            typeSymbol = symbol.EvalTypeSymbol(ProjectItem)
        End If

        If typeSymbol Is VBSymbol.VoidSymbol Then
            Return "void"
        End If

        If Not symbolIsType Then
            ' A Control-typed parameter, function or property keeps the literal name Control in
            ' two cases: its function belongs to an interface or event source, or its owner class
            ' is rendered as an interface. Otherwise the System.Windows.Forms.Control case below
            ' decides between Control and object.
            If symbol.TypeName = "Control" Then
                If symbol.IsKindOf(SymbolKind.Parameter, SymbolKind.Function, SymbolKind.Property) Then
                    Dim func As VBSymbol
                    func = IIF(symbol.Kind = SymbolKind.Parameter, symbol.ParentSymbol, symbol)
                    If ProjectItem.FindInterfaceName(func, Nothing) IsNot Nothing OrElse
                           ProjectItem.FindEventSourceName(func, Nothing, True) IsNot Nothing Then
                        Return symbol.TypeName
                    End If

                    If func.ParentSymbol IsNot Nothing AndAlso func.ParentSymbol.GetProjectItem(False) IsNot Nothing Then
                        renderMode = func.ParentSymbol.GetProjectItem(False).RenderMode
                        If renderMode = ClassRenderMode.Interface OrElse renderMode = ClassRenderMode.ClassAndInterface Then
                            Return symbol.TypeName
                        End If
                    End If
                End If
            End If
        End If

        typeName = typeSymbol.NetName
        ' A private type, or a ByrefString type, declared in another class is qualified with that
        ' class's name, for example Owner.TypeName. Types of the current item stay unqualified.
        If Not symbolIsType AndAlso (typeSymbol.Scope = SymbolScope.Private OrElse typeSymbol.TestModifiers(SymbolModifiers.ByrefString)) AndAlso typeSymbol.ParentSymbol IsNot Nothing AndAlso typeSymbol.ParentSymbol IsNot ProjectItem.Symbol Then
            ' Qualify the type with the name of the class that defines it
            ownerName = typeSymbol.GetProjectItemSymbol().NetNameWithClassSuffix(Nothing)
            typeName = OutputCode.FormatCode("§0.§1", ownerName, typeName)
        End If

        created = ProjectItem.PeekSymbol()
        If created IsNot Nothing Then
            Dim changeTypePragma As VBPragma = created.SearchPragma("changetype", typeName)
            If changeTypePragma IsNot Nothing Then
                ' Use user defined type name translation
                Return changeTypePragma.Arguments(1)
            End If
        End If

        ' Nested .NET types use "+" in FullName, so Outer+Inner becomes Outer.Inner. A
        ' VB6Translate attribute with a MemberName then replaces that with its C# name.
        If TypeOf typeSymbol.Value Is Type Then
            ' We have a type
            netType = CType(typeSymbol.Value, Type)

            ' Make sure we have added the required reference for External libraries
            Project.EnsureDllIsReferenced(netType)

            ' Get the type name
            typeName = netType.FullName.Replace("+"c, "."c)

            ' Lookup the VB6Translate attribute
            translateAttr = GetCustomAttribute(Of VB6TranslateAttribute)(netType)
            If translateAttr IsNot Nothing AndAlso Not String.IsNullOrEmpty(translateAttr.MemberName) Then
                typeName = translateAttr.MemberNameCS
            End If
        ElseIf Not typeSymbol.IsInProject(Project) AndAlso TypeOf typeSymbol.GetProjectSymbol().Value Is VBProject Then
            prj = CType(typeSymbol.GetProjectSymbol().Value, VBProject)
            typeName = prj.NetName & "." & typeName
        ElseIf typeSymbol.Kind = SymbolKind.Type AndAlso typeSymbol.Scope = SymbolScope.Private AndAlso Project.PublicTypes(typeSymbol.Name) IsNot Nothing Then
            typeName = typeName & "_Private"
        ElseIf typeSymbol.Kind = SymbolKind.Type AndAlso Project.DeclareSymbols(typeSymbol.Name) IsNot Nothing Then
            typeName = typeName & "UDT"
        Else
            typeName = TranslateHelpersCS.ConvertVBNETToCSharpTypeNameCS(typeName)
        End If

        ' Substring(7) removes "System.", so System.Double becomes double. Int16, Int32, Single
        ' and Boolean need explicit C# keywords because their names differ from the keywords.
        If typeName.StartsWith("System.") Then
            ' Shorten sys type name
            Select Case typeName
                Case "System.Boolean"
                    typeName = "bool"
                Case "System.Int16"
                    typeName = "short"
                Case "System.Int32"
                    typeName = "int"
                Case "System.Single"
                    typeName = "float"
                Case "System.Byte", "System.Double", "System.Decimal", "System.String", "System.Object"
                    typeName = typeName.Substring(7).ToLower()
                Case "System.Windows.Forms.Control"
                    If symbolIsType = False Then
                        If symbol.IsKindOf(SymbolKind.Parameter, SymbolKind.Function, SymbolKind.Property) Then
                            typeName = "Control"
                        Else
                            typeName = "object"
                        End If
                    Else
                        typeName = "object"
                    End If
                Case "System.Drawing.Color"
                    typeName = "Color"
            End Select
        ElseIf typeName = TranslateHelpers.DropLibraryNamespace(typeName) Then
            typeName = SpecialRulesManager.RenameType(typeName)
        Else
            typeName = TranslateHelpers.DropLibraryNamespace(typeName)
        End If

        If symbol.IsFixedString() Then
            typeName = GetType(VB6FixedString).Name
            len = symbol.GetTextPragma("setstringsize", "")
            If len.Length = 0 AndAlso symbol.IsArray() Then
                len = symbol.FixedStringSize
            End If
            If len.Length > 0 Then
                symbol.SetModifiers(SymbolModifiers.UseVB6FixedStringNN)
                If IsNumeric(len) = False Then
                    len = VBArgument.EvaluateAndRender(len, ProjectItem, ArgumentKind.Scalar, False)
                End If
                typeName &= "_" & len
                If IsNumeric(len) AndAlso Not Project.FixedLengthStringSizes.Contains(len) Then
                    Project.FixedLengthStringSizes.Add(len)
                End If
            End If
        End If

        ' An alias name replaces everything computed so far unless the caller suppresses it.
        If Not suppressAliasReplacement Then
            aliasName = typeSymbol.GetAliasName(Nothing)
            If Not String.IsNullOrEmpty(aliasName) Then
                typeName = aliasName
            End If
        End If

        ' A plain object type may be narrowed to the inferred type of the symbol's uses.
        If Not symbolIsType AndAlso IsAnyOf(typeName, "object") Then
            typeName = symbol.EvalInferredTypeNameCS(ProjectItem, typeName)
        End If

        typeName = symbol.GetNetTypeName(typeName)

        ' After New, classes of the migrated project get their class suffix. External types keep
        ' their names.
        If followsNewOperator AndAlso Not typeSymbol.IsExternal() Then
            typeName = typeSymbol.NetNameWithClassSuffix(typeName)
        End If

        If symbol.IsKindOf(SymbolKind.LocalVar, SymbolKind.ClassVar) AndAlso symbol.IsAutoInstancing() AndAlso symbol.GetBooleanPragma("autonew", False) Then
            symbol.SetModifiers(SymbolModifiers.UseAutoNew)
        End If

        ' GetType(...).Name gives VB6Array`1, so replacing `1 with "<" yields the VB6Array<
        ' prefix. A type already wrapped this way is left as is.
        If typeName.StartsWith(GetType(VB6Array(Of )).Name.Replace("`1", "<")) OrElse
           typeName.StartsWith(GetType(VB6ArrayNew(Of )).Name.Replace("`1", "<")) Then
            ' We already have a VB6Library array replacement
        ElseIf symbol.IsArray() AndAlso Not symbol.TestModifiers(SymbolModifiers.ParamArray) Then
            ' Array symbols flagged UseVB6Array become VB6Array<T>. They become VB6ArrayNew<T>
            ' instead when their elements need creating: fixed strings, auto-new objects, or UDTs
            ' needing initialization. The generic name is cut at the backtick. UseAutoNew is
            ' cleared after this step for every array symbol here.
            If symbol.TestModifiers(SymbolModifiers.UseVB6Array) Then
                Select Case symbol.Kind
                    Case SymbolKind.Function, SymbolKind.PropertyGet, SymbolKind.Property, SymbolKind.TypeItem, SymbolKind.ClassVar, SymbolKind.LocalVar, SymbolKind.Parameter
                        objectNames = GetType(VB6Array(Of Integer)).Name
                        If symbol.IsFixedString() OrElse symbol.TestModifiers(SymbolModifiers.UseAutoNew) OrElse symbol.IsUDTRequiringInitialization(ProjectItem, True) Then
                            objectNames = GetType(VB6ArrayNew(Of Integer)).Name
                        End If

                        objectNames = objectNames.Substring(0, objectNames.IndexOf("`"c))
                        typeName = OutputCode.FormatCode("§0<§1>", objectNames, TranslateHelpersCS.ConvertVBNETToCSharpTypeNameCS(typeName))
                End Select
                symbol.ClearModifiers(SymbolModifiers.UseAutoNew)

            ElseIf symbol.IsFunctionOrProperty() Then
                Dim rank As Integer = Math.Max(symbol.GetArrayRankPragma(-1), 1)
                typeName = TranslateHelpersCS.ConvertVBNETToCSharpTypeNameCS(typeName) & OutputCode.FormatCode("[§0]", New String(","c, rank - 1))
            End If
        End If

        ' object becomes dynamic when the symbol's uses require late binding.
        If typeName = "object" AndAlso symbol.UsesDynamic(False) Then
            typeName = "dynamic"
        End If

        ' Namespaces already imported into the generated file are removed last, after every
        ' earlier rule has seen the full name.
        Return DropImportedNamespace(typeName)
    End Function

    ''' <summary>
    ''' Converts one assignment whose Arguments(0) is the target and Arguments(1) is the value.
    ''' formatMask places dest as §0 and source as §1. Only the plain "§0 = §1" mask reaches the
    ''' default-member, font, picture and variant rewrites near the end.
    ''' </summary>
    Private Function ConvertAssignmentCS(statement As VBStatement, argKind As ArgumentKind, formatMask As String) As String
        Const setKeyword As String = "set "

        Dim textType As String, target As VBArgument, dest As String, source As String
        Dim expr As VBArgument, ownerType As VBSymbol, targetType As VBSymbol, sourceType As VBSymbol, result As String
        Dim isScalarAssignment As Boolean, arrayName As String, sz As Integer

        target = statement.Arguments(0)
        expr = statement.Arguments(1)
        dest = ConvertExpressionCS(target, argKind, Nothing, "")

        ' The target's rightmost operand gives the source conversion its context. textType
        ' receives the source's C# type, which is mapped back to a VB6 name so
        ' ConvertLiteralAssignmentCS can compare it with the target type.
        source = ConvertExpressionCS(expr, argKind, target.GetRightmostOperand(Nothing), textType)
        textType = TranslateHelpersCS.ConvertCSharpTypenameToVB6(textType, True)

        Const methodCallRegexSet As String = "^§h\.AutoNew\((ref\s*)?(?<var>[\p{L}\d_]+)\)$"

        ' Strip off AutoNew() when assigning instance
        Dim matches = Regex.Match(dest, OutputCode.FormatCode(methodCallRegexSet), RegexOptions.IgnoreCase)
        ' A target rendered as an AutoNew(x) or AutoNew(ref x) wrapper is reduced to x, so the
        ' instance itself is assigned rather than the wrapper call.
        If matches.Success Then
            dest = matches.Groups("var").Value
        End If

        ' Walks the member-access tree through Operands(1). For a right-nested a.b.c, ownerType
        ' ends as b and op as c, the member actually assigned.
        Dim op = target
        ownerType = op.Symbol
        While op.Symbol.Name = "."
            ownerType = op.Operands(0).Symbol
            op = op.Operands(1)
        End While

        ' Inside a With block the owner is the rightmost operand of the innermost With expression.
        If ownerType Is VBSymbol.WithSymbol Then
            ownerType = ProjectItem.WithStack.Peek().GetRightmostOperand(Nothing).Symbol
        End If
        ownerType.EvalTypeSymbol(ProjectItem)
        op.Symbol.EvalTypeSymbol(ProjectItem)

        ' Literal fitting is skipped for Variant targets, which accept any literal unchanged.
        If Not IsAnyOf(op.Symbol.TypeSymbol.Name, "Variant") Then
            source = ConvertLiteralAssignmentCS(source, op.Symbol, textType)
        End If

        targetType = target.GetRightmostOperand(Nothing).Symbol
        sourceType = expr.GetRightmostOperand(Nothing).Symbol

        ' A Set statement on a member that must keep its assignment kind becomes a setobj_ call.
        ' For example, obj.get_Item(1) becomes obj.setobj_Item(1, src). An indexed default
        ' property obj[1] becomes obj.setobj_Item(1, src) when the class's default member is Item.
        ' The trailing character of dest is dropped because the new mask supplies ", source)".
        If targetType.MustPreserveAssignmentKind() Then
            If statement.CodeText.ToLower().StartsWith(setKeyword) Then
                If targetType.IsDefaultProperty() AndAlso dest.TrimEnd().EndsWith("]") Then
                    Dim openP As Integer = dest.LastIndexOf("[")
                    Dim projItem As VBProjectItem = targetType.ParentSymbol.GetProjectItem(False)
                    If projItem IsNot Nothing AndAlso Not String.IsNullOrEmpty(projItem.DefaultMemberName) Then
                        dest = dest.Substring(0, openP) & OutputCode.FormatCode(".setobj_§0(§1", projItem.DefaultMemberName, dest.Substring(openP + 1, dest.Length - openP - 2))
                    End If
                Else
                    Dim periodPos As Integer = dest.LastIndexOf("."c)
                    If StartsWithAnyOf(dest.Substring(periodPos + 1), "get_", "set_") Then
                        dest = dest.Remove(periodPos + 1, 4)
                    End If

                    dest = dest.Substring(0, periodPos) & ".setobj_" & dest.Substring(periodPos + 1, dest.Length - periodPos - 2)
                End If

                formatMask = "§0, §1)"
            ElseIf argKind = ArgumentKind.Scalar AndAlso sourceType.IsDefaultMember(False) AndAlso source.Contains(".") Then
                ' Strip off default member
                Dim memberMatch = Regex.Match(source, "\.\w+\s*$")
                If memberMatch.Success Then
                    Dim memberName = memberMatch.Value.TrimEnd()
                    If Not Regex.IsMatch(statement.CodeText, "\" & memberName & "\s*", RegexOptions.IgnoreCase) Then
                        ' Only strip when not used explicitly
                        source = Regex.Replace(source, "\.\w+\s*$", "")
                    End If
                End If
            End If
        End If

        ' Needed to avoid extra ToBitmap() conversions in subsequent statements
        isScalarAssignment = IsAnyOf(formatMask, "§0 = §1", "§1")

        ' Ensure type conversion of the assigned value
        source = Converter.ConvertAssignmentValueCS(source, argKind, expr, targetType, target, textType, isScalarAssignment)

        ' Format assignment
        result = OutputCode.FormatCode(formatMask, dest, source)

        ' A result ending in ")" is already a call form, so it is not treated as a copy.
        ' Array-to-array assignments, and array/Variant mixes that do not involve VB6Variant, are
        ' wrapped in CloneArray. This applies only when both sides are plain names and the target
        ' is not a function return variable. All other rewrites are then skipped.
        If Not result.EndsWith(")") Then
            If (targetType.IsArray() AndAlso sourceType.IsArray()) OrElse
                (targetType.IsArray() AndAlso Not sourceType.IsArray() AndAlso sourceType.IsVariant() AndAlso Not sourceType.IsVB6Variant()) OrElse
                (Not targetType.IsArray() AndAlso targetType.IsVariant() AndAlso Not targetType.IsVB6Variant() AndAlso sourceType.IsArray()) Then

                ' Clone arrays when plain variables are assigned
                If target.GetRightmostOperand(Nothing).Operands.Count = 0 AndAlso
                        expr.GetRightmostOperand(Nothing).Operands.Count = 0 AndAlso
                        targetType.TestModifiers(SymbolModifiers.ReturnVariable) = False Then
                    result = OutputCode.FormatCode(formatMask, dest, "§h.CloneArray(" & source & ")")
                    GoTo SkipSpecialTreatment
                End If
            End If
        End If

        ' Check for UDT requiring cloning
        If expr.Symbol.IsUDTRequiringCloning(ProjectItem) Then
            ' UDT values needing a copy get .Clone() appended to the whole formatted result.
            result = OutputCode.FormatCode(formatMask, dest, source & ".Clone()")
        ElseIf op.Symbol.NetType IsNot Nothing AndAlso GetType(Image).IsAssignableFrom(op.Symbol.NetType) AndAlso PendingIconWarning Then
            If result.EndsWith(".ToBitmap()") = False Then
                result &= ".ToBitmap()"
            End If
            PendingIconWarning = False
        ElseIf PendingIconWarning AndAlso op.Symbol.NetType Is GetType(Icon) Then
            PendingIconWarning = False
        ElseIf targetType.IsNonDefaultPropertyWithParameters() AndAlso dest.Contains("get_") AndAlso dest.EndsWith(")") Then

            ' Transform dest.get_Member(args) = str to dest.set_Member(args, str)
            Dim getPos As Integer = dest.LastIndexOf("get_" & targetType.Name)
            ' get_X(args) = s becomes set_X(args, s). Tracing obj.get_Caption(1) with source s:
            ' the prefix is obj., then "s", then et_Caption(1 with the final ")" dropped, giving
            ' obj.set_Caption(1, s).
            result = dest.Substring(0, getPos) & "s" & dest.Substring(getPos + 1, dest.Length - getPos - 2) & ", " & source & ")"

        ElseIf dest.EndsWith(".get_Bookmark()") OrElse dest.EndsWith(".get_CacheSize()") Then
            Dim getPos As Integer = dest.LastIndexOf("get_")
            ' Same swap for parameterless properties. rs.get_Bookmark() with source b gives
            ' rs.set_Bookmark(b).
            result = dest.Substring(0, getPos) & "s" & dest.Substring(getPos + 1, dest.Length - getPos - 2) & source & ")"

        ElseIf dest.StartsWith(TranslateHelpers.VB6HelpersClassName & ".Mid(") Then
            'VB6Helpers.Mid(Mystring,1,2)="x"
            arrayName = DeleteFromEnd(dest.Substring(TranslateHelpers.VB6HelpersClassName.Length + 5), 1)

            Dim target1 = arrayName.Split(","c)(0)
            Dim match = Regex.Match(arrayName, "^" & TranslateHelpers.VB6HelpersClassName & "\.\w+\((?<var>\w+)\),")

            If match.Success Then
                target1 = match.Groups("var").Value
            End If
            result = OutputCode.FormatCode("§0 = §h.MidSet(§1, §2)", target1, arrayName, source)
        End If

SkipSpecialTreatment:

        ' Other masks are statement fragments, so the rewrites below do not apply to them.
        If formatMask <> "§0 = §1" Then
            Return result
        End If

        ' Use SetNothing when the autodispose pragma is enabled
        If argKind = ArgumentKind.Object AndAlso source = "null" AndAlso op.Symbol.TypeSymbol.IsDisposable() AndAlso
            op.Symbol.GetEnumPragma(Of ThreeValueMode)("autodispose", ThreeValueMode.No) <> ThreeValueMode.No Then

            result = OutputCode.FormatCode("§h.SetNothing(ref §0)", dest)
            GoTo SkipSmartAssignment
        End If

        ' Assigning null to this cannot be expressed in C#. The line is emitted as a comment and a
        ' warning is recorded.
        If Regex.IsMatch(result, "^\s*this\s*=\s*null\s*$") Then  ' Must be at the beginning of the line
            AppendWarning(VB6WarningID.VB6Class_CannotSetThisTo_Nothing)
            result = "//EXCLUDED: " & result  ' The this=null statement is translated into a comment
            GoTo SkipSmartAssignment
        End If

        ' If the default-member argument is an identifier and the source is a special constant,
        ' that identifier is assigned directly. Otherwise SetDefaultMember receives the call's
        ' inner argument text by reference.
        If TranslateHelpers.GetDefaultMemberArgument(dest) IsNot Nothing Then
            ' Assignment to the default member of an object variable
            Dim defaultMemberArgument As String = TranslateHelpers.GetDefaultMemberArgument(dest)
            If ParseHelpers.IsIdentifierName(defaultMemberArgument) AndAlso TranslateHelpers.IsSpecialConstant(source) = True Then
                result = OutputCode.FormatCode("§0 = §1", defaultMemberArgument, source)
            Else
                result = OutputCode.FormatCode("§h.SetDefaultMember(ref §0, §1)", DeleteFromEnd(dest.Substring(dest.IndexOf("(") + 1), 1), source)
            End If

        ElseIf TranslateHelpersCS.GetInvokeArgumentCS(dest) IsNot Nothing Then
            result = OutputCode.FormatCode("§h.Set(§0, §1)", TranslateHelpersCS.GetInvokeArgumentCS(dest), source)
        ElseIf NeedGetDefaultMember.Contains(dest) Then
            NeedGetDefaultMember.Remove(dest)
            NeedSetDefaultMember.Add(dest)
        ElseIf ownerType.IsGdiFont(False) Then
            ' Transform font property assignments
            textType = op.Symbol.NetName
            If IsAnyOf(textType, "Name", "Size", "GdiCharSet", "Bold", "Italic", "Underline", "Strikeout") Then
                dest = dest.Substring(0, dest.LastIndexOf("."c))
                If dest.Length = 0 Then dest = ProjectItem.WithTextStack.Peek()
                result = OutputCode.FormatCode("§1 = §h.FontChange§0(§1, §2)", textType, dest, source)
            ElseIf dest.StartsWith(TranslateHelpers.VB6HelpersClassName & ".GetFontWeight(") Then
                sz = dest.IndexOf("(")
                result = OutputCode.FormatCode("§0 = §h.SetFontWeight(§0, §1)", DeleteFromEnd(dest.Substring(sz + 1), 1), source)
            End If

        ElseIf dest.StartsWith(TranslateHelpers.VB6HelpersClassName & ".GetPictureHandle(") AndAlso source.StartsWith(TranslateHelpers.VB6HelpersClassName & ".GetPictureHandle(") Then
            ' Unwrap the picture handle on both sides of the assignment
            Dim objPicDest = Regex.Match(dest, "^\w+\.GetPictureHandle\((?<arg>.+?)\)$", RegexOptions.IgnoreCase)
            Dim objPicSource = Regex.Match(source, "^\w+\.GetPictureHandle\((?<arg>.+?)\)$", RegexOptions.IgnoreCase)

            If objPicDest.Success AndAlso objPicSource.Success Then
                result = OutputCode.FormatCode("§0 = §1", objPicDest.Groups("arg").Value, objPicSource.Groups("arg").Value)
            End If

        ElseIf sourceType.IsVB6Variant() AndAlso Not targetType.IsVB6Variant() AndAlso (Not targetType.IsScalar(True) OrElse op.IsArray(Nothing)) AndAlso (targetType.TypeSymbol Is Nothing OrElse targetType.TypeSymbol.SupportsVariantConversion(False) = False) Then
            TranslateHelpers.AppendValueSuffix(result)
        ElseIf sourceType.TypeSymbol IsNot Nothing AndAlso targetType.TypeSymbol IsNot Nothing AndAlso sourceType.TypeSymbol.Name <> targetType.TypeSymbol.Name AndAlso (Not sourceType.IsStdPicture(True) OrElse Not targetType.IsStdPicture(True)) AndAlso (Not sourceType.IsGdiFont(False) OrElse Not targetType.IsGdiFont(False)) Then

            Dim destDefault As VBSymbol, srcDefault As VBSymbol

            destDefault = targetType.TypeSymbol.GetDefaultSymbol(Nothing, False)
            If destDefault IsNot Nothing Then
                If destDefault.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso destDefault.TypeSymbol.Name <> "Object" Then
                    If destDefault.ParametersCount = 0 Then
                        If destDefault.IsAssignableFrom(sourceType, argKind) Then
                            result = OutputCode.FormatCode("§0.§1 = §2", dest, destDefault.NetName, source)
                        Else
                            ' Retrieve the default member of the source type
                            srcDefault = sourceType.TypeSymbol.GetDefaultSymbol(Nothing, False)
                            If srcDefault IsNot Nothing AndAlso srcDefault.ParametersCount = 0 AndAlso
                                        srcDefault.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso srcDefault.TypeSymbol.Name <> "Object" Then
                                If destDefault.IsAssignableFrom(srcDefault, argKind) Then
                                    result = OutputCode.FormatCode("§0.§1 = §2", dest, destDefault.NetName, source)
                                    If result.EndsWith("." & srcDefault.NetName) = False Then
                                        result &= "." & srcDefault.NetName
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

SkipSmartAssignment:

        Return result
    End Function

    ''' <summary>
    ''' Fits a literal source to the target's VB type, returns the new text, and stores the target
    ''' type name into expressionTypeName. Text that is not a numeric literal, a quoted number or
    ''' true/false is returned unchanged.
    ''' </summary>
    Private Function ConvertLiteralAssignmentCS(text As String, targetSymb As VBSymbol, ByRef expressionTypeName As String) As String
        ' Called, if a constant literal (bool, int, string, real, ..) should be assigned to typeName directly.

        ' Determine type!
        targetSymb.TypeSymbol = Nothing ' Required to avoid a cached type
        ' The cached type symbol is cleared first so the type is evaluated freshly.
        targetSymb.EvalTypeSymbol(ProjectItem)
        Dim typeName As String = targetSymb.TypeSymbol.Name

        Dim isReal, isString, isBool As Boolean
        ' OLE_OPTEXCLUSIVE values are treated as Boolean.
        If EqualStrings(typeName, "OLE_OPTEXCLUSIVE") Then typeName = "Boolean"

        ' No work is needed when the expression already has the target's type.
        If typeName = expressionTypeName Then
            Return text
        End If

        ' Capture the type name of the value
        Dim match = Regex.Match(text, "^((?<num>[+-]?(\d+|\d*\.\d+)([ED][+-]?\d+)?)(?<suffix>[IFMDS])?|""(?<str>[+-]?(\d+|\d*\.\d+)([ED][+-]?\d+)?)""|(?<bool>false|true))$", RegexOptions.IgnoreCase)
        If Not match.Success Then Return text

        Dim numeric As String = match.Groups("num").Value
        Dim typeSuffix As String = match.Groups("suffix").Value

        ' A decimal point, comma or exponent marks a real, so 1E5 counts as real.
        isReal = Regex.IsMatch(numeric, "[\.,EeDd]")
        isString = match.Groups("str").Success
        isBool = match.Groups("bool").Success

        ' A quoted number is re-quoted only if it is real; a quoted integer such as "12" continues
        ' as bare 12.
        If isString Then
            numeric = match.Groups("str").Value
            If Regex.IsMatch(numeric, "[\.,EeDd]") Then
                numeric = """" & numeric & """"
                isReal = True
            End If
        ElseIf isBool Then
            ' Booleans use VB numeric values: False is 0 and True is -1.
            numeric = IIF(IsAnyOf(text, "False"), "0", "-1")
        End If

        If isReal Then
            ' VB's D exponent becomes E, so 1.5D3 becomes 1.5E3.
            numeric = numeric.ToUpper().Replace("D", "E")
        End If

        ' Integer literals map to false only when they are 0, so 5 becomes true. Reals need a
        ' runtime conversion.
        If typeName = "Boolean" Then
            If Not isReal Then
                numeric = IIF(numeric = "0", "false", "true")
            Else
                numeric = GenerateConversionCS("bool", numeric, Nothing)
            End If
        ElseIf typeName = "Integer" Then
            Dim shortValue As Short
            If isReal OrElse Not Short.TryParse(numeric, shortValue) Then
                numeric = GenerateConversionCS("short", numeric, Nothing)
            End If
        ElseIf typeName = "Long" OrElse targetSymb.IsEnumValue() Then
            Dim intValue As Integer
            If isReal OrElse Not Integer.TryParse(numeric, intValue) Then
                numeric = GenerateConversionCS("int", numeric, Nothing)
            End If
        ElseIf typeName = "Single" Then
            If isReal Then
                Dim singleValue As Single
                If Single.TryParse(numeric, singleValue) AndAlso Not isString Then
                    numeric = numeric & "F"
                Else
                    numeric = GenerateConversionCS("float", numeric, Nothing)
                End If
            End If
        ElseIf typeName = "Double" Then
            If isString AndAlso isReal Then
                numeric = GenerateConversionCS("double", numeric, Nothing)
            End If
        ElseIf typeName = "Currency" Then
            If isReal Then
                Dim decimalValue As Decimal
                If Decimal.TryParse(numeric, decimalValue) AndAlso Not isString Then
                    numeric = numeric & "M"
                Else
                    numeric = GenerateConversionCS("decimal", numeric, Nothing)
                End If
            End If

        ElseIf IsAnyOf(typeName, "String", "String*") Then
            If isString Then
                numeric = text
            ElseIf isBool Then
                If IsAnyOf(text, "true", "false") Then
                    numeric = TranslateHelpers.EmbedInQuotes(text, False)
                Else
                    numeric = GenerateConversionCS("string", numeric, Nothing)
                End If
            Else
                If Not isReal Then
                    numeric = OutputCode.FormatCode("""§0""", numeric)
                Else
                    numeric = GenerateConversionCS("string", numeric, Nothing)
                End If
            End If
        End If

        ' For target types not listed, the processed numeric text is still returned, so a Boolean
        ' literal becomes 0 or -1.
        expressionTypeName = typeName
        Return numeric
    End Function

End Class
