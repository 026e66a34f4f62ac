' Generates C# source text for members of a migrated VB6 project. It builds full property
' declarations from Get/Let/Set procedure data, and also produces COM, designer-serialization,
' DefaultValue, MarshalAs and annotation attributes, plus implicit VB6Variant conversion
' operators. GeneratePropertyCodeCS either emits a C# property or indexer with get/set accessors,
' or separate get_/set_/setobj_ methods whose public signatures are also appended to
' InterfaceCode. ProcessDefaultValueAttributesCS runs over already generated code. It gathers
' default values from WriteProperty calls into the shared propertyDefaultValues dictionary, then
' its callback fills or removes %name% DefaultValue placeholders. All templates use numbered §
' placeholders that OutputCode.FormatCode and AppendCode expand.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator


#Region "State variables"

#End Region 'State variables

    ''' <summary>
    ''' Merges the Get, Let and Set procedures of one VB6 property into a single piece of C# text.
    ''' Any hoisted static declarations come first, followed by attributes, the declaration, the
    ''' accessors or get_/set_ methods, and optional setobj_, Locked6 and ShouldSerialize/Reset
    ''' members.
    ''' </summary>
    Private Function GeneratePropertyCodeCS(ByVal propData As VBPropertyData) As String

        Dim scope As SymbolScope
        Dim scopeText As String
        Dim setScopeText As String
        Dim unitText As String
        Dim getSymbol As VBSymbol
        Dim getText As String
        Dim definesVariable As Boolean
        Dim letSymbol As VBSymbol
        Dim letText As String
        Dim byRefText As String
        Dim inLineText As String
        Dim preserveLetAsSet As Boolean

        Dim symbol As VBSymbol = propData.Symbol
        getSymbol = propData.GetSymbol
        letSymbol = propData.LetSymbol
        Dim setSymbol As VBSymbol = propData.SetSymbol
        Dim paramText As String
        Dim nameText As String
        Dim typeText As String
        Dim useVB6Array As Boolean
        Dim parameterSymbol As VBSymbol = Nothing

        ' When the Let/Set distinction must be preserved, the Set body is emitted as a separate
        ' setobj_ method further down, and the scope and parameter-name warnings for Set are
        ' suppressed.
        preserveLetAsSet = symbol.MustPreserveAssignmentKind()
        Dim generateGetSetMethods As Boolean = propData.RequiresGetSetMethods

        ' A property with parameters becomes a C# indexer (this[...]) only in property form; in
        ' get/set-method form the parameters go into the method signatures instead.
        definesVariable = (symbol.ParametersCount > 0 AndAlso Not generateGetSetMethods)

        Dim unusedMemberWarning As String = ""

        getText = ""
        letText = ""
        byRefText = ""
        setScopeText = ""

        ' The warning is always computed. In remove mode it is written straight to CodeBuilder;
        ' otherwise it is carried in unusedMemberWarning and prepended to propertyText.
        unusedMemberWarning = GetUnusedMemberWarning(symbol, Nothing, False, CurrentBlockRemoveMode)
        If CurrentBlockRemoveMode = MigrationMode.On Then
            AppendCode(CodeBuilder, CodeIndentLevel, unusedMemberWarning)
        End If

        If getSymbol IsNot Nothing Then
            ' getText, letText and setScopeText are later emitted at the top of the get, let and
            ' set bodies respectively.
            CheckPropertyParameters(getSymbol, VB6WarningID.CodeOutOfScope, getText, symbol)
        End If
        If letSymbol IsNot Nothing Then
            ' Let takes precedence: its scope and its last (value) parameter drive the setter, and
            ' Set supplies them only when there is no Let.
            scope = letSymbol.Scope
            parameterSymbol = letSymbol.LastParameter
            CheckPropertyParameters(letSymbol, VB6WarningID.PropertyLetParameters, letText, symbol)
        End If
        If setSymbol IsNot Nothing Then
            CheckPropertyParameters(setSymbol, VB6WarningID.CodeOutOfScope, setScopeText, symbol)
            Dim setParameter As VBSymbol = setSymbol.LastParameter
            If letSymbol Is Nothing Then
                scope = setSymbol.Scope
                parameterSymbol = setParameter
            Else
                ' When Let and Set have different scopes, the wider of the two is used for the
                ' combined setter.
                If setSymbol.Scope <> scope Then
                    scope = VBSymbol.HigherVisibilityScope(scope, propData.SetSymbol.Scope)
                    If Not preserveLetAsSet Then
                        setScopeText &= VBWarning.GetRemarkText(symbol, VB6WarningID.ScopeDifference, 2)
                    End If
                End If
                ' The combined setter receives the value under the Let parameter's name, so a
                ' local with the Set parameter's name is declared and assigned from it. This lets
                ' the Set body compile unchanged.
                If parameterSymbol.Name <> setParameter.Name Then
                    If Not preserveLetAsSet Then
                        setScopeText &= VBWarning.GetRemarkText(symbol, VB6WarningID.ParameterNameDifference, 2, parameterSymbol.Name, setParameter.Name)
                        setScopeText &= OutputCode.FormatCode("§t§t§0 §1 = §2;§n", ConvertSymbolTypeCS(parameterSymbol, False, False, False, True), setParameter.Name, parameterSymbol.Name)
                    End If
                End If
            End If
        End If

        useVB6Array = False
        ' The getter's modifier wins; otherwise the value parameter decides. The result is copied
        ' onto the property symbol so that the later type conversions see it.
        If getSymbol IsNot Nothing Then
            useVB6Array = getSymbol.TestModifiers(SymbolModifiers.UseVB6Array)
        ElseIf parameterSymbol IsNot Nothing Then
            useVB6Array = parameterSymbol.TestModifiers(SymbolModifiers.UseVB6Array)
        End If
        If useVB6Array Then symbol.SetModifiers(SymbolModifiers.UseVB6Array)

        scopeText = ""
        byRefText = ""
        ' scopeText and byRefText stay empty unless the getter or setter scope differs from the
        ' property's own scope. When non-empty they become accessor-level modifiers; for example,
        ' a setter narrower than the property yields a scoped set.
        If getSymbol IsNot Nothing AndAlso propData.GetSymbol.Scope <> symbol.Scope Then scopeText = propData.GetSymbol.ScopeText
        If parameterSymbol IsNot Nothing AndAlso scope <> symbol.Scope Then byRefText = ConvertScopeTextCS(scope.ToString) & " "

        If symbol.IsDefaultMember(False) AndAlso Not symbol.IsDefaultProperty() Then
            unusedMemberWarning &= VBWarning.GetRemarkText(symbol, VB6WarningID.VB6Default, 1)
        End If

        nameText = symbol.NetName
        typeText = ConvertSymbolTypeCS(symbol, False, False, False, True)

        ' A getter whose return type was inferred gets a remark naming the property.
        If getSymbol IsNot Nothing AndAlso ProjectItem.InferredTypes.ContainsKey(getSymbol.GetReturnSymbol) Then
            unusedMemberWarning &= VBWarning.GetRemarkText(Nothing, VB6WarningID.InferredType, 0, nameText)
        End If

        Dim propertyText As New StringBuilder
        propertyText.Append(unusedMemberWarning)
        propertyText.Append(GenerateDescriptionTextCS(symbol.Name))
        propertyText.Append(GenerateCustomAttributesCS(symbol, False))
        ' In method form the DispId, Bindable and hidden attributes go on the get_/set_ methods'
        ' text rather than on a property.
        If generateGetSetMethods Then
            propertyText.Append(GenerateDispIdAttribute(symbol, False))
            If ProjectItem.BindableProperties.Contains(symbol.Name) Then
                AppendCode(propertyText, "[§0Bindable(§0BindableSupport.Yes)] §n", SimplifyNamespace("System.ComponentModel"))
            End If
            AppendCode(propertyText, GenerateHiddenAttribute(symbol))

            ' On user controls, a property is hidden from the designer and from serialization if
            ' it has modifiers, is runtime-only, or has accessor scopes that differ from its own.
            If ProjectItem.RendersAsUserControl AndAlso Not (propData.GetModifiersText(False) = "" AndAlso Not ProjectItem.RuntimeOnlyProperties.Contains(symbol.Name) AndAlso scopeText = "" AndAlso byRefText = "") Then
                AppendCode(propertyText, "[§0Browsable(false)] §n[§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Hidden)] §n", SimplifyNamespace("System.ComponentModel"))
            End If
        ElseIf ProjectItem.RendersAsUserControl Then
            If Not (propData.GetModifiersText(False) = "" AndAlso Not ProjectItem.RuntimeOnlyProperties.Contains(symbol.Name) AndAlso scopeText = "" AndAlso byRefText = "") Then
                AppendCode(propertyText, "[§0Browsable(false)] §n[§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Hidden)] §n", SimplifyNamespace("System.ComponentModel"))
            Else
                AppendCode(propertyText, GenerateSerializationAttributesCS(propData))
            End If
        End If
        
        If getSymbol IsNot Nothing Then
            ' If the property's type was inferred, the getter's converted type is used instead.
            If ProjectItem.InferredTypes.ContainsKey(symbol) Then
                typeText = ConvertSymbolTypeCS(getSymbol, False, False, False, False)
            End If
            ' A getter returning an array gets [] appended unless VB6 arrays are in use or the
            ' type already ends in brackets. For example, int becomes int[], while int[,] is left
            ' as it is.
            If getSymbol.IsArray AndAlso Not useVB6Array AndAlso Not Regex.IsMatch(typeText, "\[,*\]$") Then
                typeText &= "[]"
            End If
        End If
        ' Members of modules, or of classes rendered as modules, are emitted as static.
        unitText = IIF(symbol.ParentSymbol.Kind = SymbolKind.Module OrElse symbol.ParentSymbol.GetProjectItem(False).RenderMode = ClassRenderMode.Module, "static ", "")
        inLineText = OutputCode.FormatCode("§0§1§2§3 §4", symbol.ScopeText, unitText, GetShadowsPrefix(nameText), typeText, nameText)
        If definesVariable Then
            inLineText = OutputCode.FormatCode("§0§1§2 this[§3]", symbol.ScopeText, GetShadowsPrefix(nameText), typeText, ConvertSymbolList(symbol.Parameters, Nothing))
            ' C# names every indexer Item by default, so any other VB name is kept through
            ' IndexerName.
            If symbol.Name <> "Item" Then
                AppendCode(propertyText, "[§0IndexerName(""§1"")] §n", SimplifyNamespace("System.Runtime.CompilerServices"), symbol.Name)
            End If
        End If

        ' Save the unprocessed declaration
        Dim getDeclaration As String = inLineText

        ' The adjusted declaration is compared with getDeclaration later on. Inequality selects
        ' the explicit-interface or public forms of get_/set_ instead of the plain ones.
        inLineText = AdjustMemberDeclarationCS(symbol, inLineText)

        If Not generateGetSetMethods Then propertyText.Append(inLineText)

        ' When accessor scopes differ, the leading "public " (7 characters) is dropped and the
        ' modifiers from GetModifiersText(True) are put in front.
        If Not generateGetSetMethods AndAlso (scopeText <> "" OrElse byRefText <> "") Then
            If inLineText.StartsWith("public ") Then inLineText = inLineText.Substring(7).TrimStart
            inLineText = propData.GetModifiersText(True) & inLineText
        End If

        If Not generateGetSetMethods Then
            AppendCode(propertyText, "§n{§n")
        End If
        Dim paramListText As String = ""
        If symbol.ParametersCount > 0 Then paramListText = ConvertSymbolList(symbol.Parameters, Nothing)

        ' Each accessor body is split into three parts: leading private [static] declaration
        ' lines, remark lines, and the code inside the outermost braces. An empty string does not
        ' match and stays empty.
        Dim codeRegex As New Regex("^(?<static>(\s*private (static )?.+?;\s*\r?\n)*)(?<remark>\s*//.*?\r?\n)*\s*{(?<code>.+?\n)\s*}\s*$", RegexOptions.Singleline)
        ' The hoisted declarations from all three accessors cannot stay inside an accessor, so
        ' they are collected here and returned ahead of the property text.
        Dim staticCode As String = codeRegex.Replace(propData.GetCode, "${static}") & codeRegex.Replace(propData.LetCode, "${static}") & codeRegex.Replace(propData.SetCode, "${static}")
        ' From here on the stored code keeps only the remarks and the inner statements, without
        ' the enclosing braces.
        propData.GetCode = codeRegex.Replace(propData.GetCode, "${remark}${code}")
        propData.LetCode = codeRegex.Replace(propData.LetCode, "${remark}${code}")
        propData.SetCode = codeRegex.Replace(propData.SetCode, "${remark}${code}")

        If getSymbol IsNot Nothing Then
            Dim extraText = ""
            If Not generateGetSetMethods Then
                AppendCode(propertyText, "§t§0get§n§t{§n§1§t§t§2§3§t}§n", scopeText, getText, extraText, propData.GetCode, unitText)
            Else
                ' An unchanged declaration gives a plain get_ method using the getter scope, or
                ' the property scope if there is none. Public ones are mirrored as signatures in
                ' InterfaceCode.
                If inLineText = getDeclaration Then
                    ' no shadow is necessary
                    If String.IsNullOrEmpty(scopeText) Then scopeText = symbol.ScopeText().TrimEnd() & " "
                    AppendCode(propertyText, "§0§8§1§2 get_§3(§4)§n{§n§5§6§7}§n§n", scopeText, GetShadowsPrefix(nameText), typeText, nameText, paramListText, getText, extraText, propData.GetCode, unitText)
                    If scopeText.StartsWith("public") Then
                        AppendCode(InterfaceCode, "§0 get_§1(§2);§n", typeText, nameText, paramListText)
                    End If
                Else
                    If Not symbol.GetCSharpOption("ExplicitInterfaceImplementation") Then
                        AppendCode(propertyText, "public §7§0§1 get_§2(§3)§n{§n§4§5§6}§n§n", GetShadowsPrefix(nameText), typeText, nameText, paramListText, getText, extraText, propData.GetCode, unitText)
                    Else
                        ' The declaration is split on spaces, so parts(0) is the type and parts(1)
                        ' the qualified name. For int IFoo.Value this emits int
                        ' IFoo.get_Value(...).
                        Dim parts = inLineText.Split(" "c)
                        AppendCode(propertyText, "§0 §1(§2)§n{§n§3§4§5}§n§n", parts(0), parts(1).Replace(".", ".get_"), paramListText, getText, extraText, propData.GetCode)
                    End If
                End If
            End If
        End If

        If parameterSymbol IsNot Nothing Then
            Dim extraText = ""
            ' A type ending in a parenthesized suffix is split into its name and that suffix,
            ' unless VB6 arrays are in use.
            Dim typeMatch As Match = Regex.Match(typeText, "^(?<name>.+)(?<par>\(.*\))$")
            If typeMatch.Success AndAlso Not useVB6Array Then
                typeText = typeMatch.Groups("name").Value
                extraText = typeMatch.Groups("par").Value
            End If
            Dim parameterText As String = ConvertSymbolCS(parameterSymbol, "", False)
            Dim startText = typeText & extraText & " "
            parameterText.StartsWith(startText)
            If Not generateGetSetMethods Then
                AppendCode(propertyText, "§t§0set§n§t{§n", byRefText)
            ElseIf symbol.ParametersCount = 0 Then
                If String.IsNullOrEmpty(byRefText) Then byRefText = symbol.ScopeText().TrimEnd() & " "
                AppendCode(propertyText, "§n§0§3void set_§1(§2 value)§n§t{§n", byRefText, nameText, typeText, unitText)
                If byRefText.StartsWith("public") Then
                    AppendCode(InterfaceCode, "void set_§0(§1 value);§n", nameText, typeText)
                End If
            Else
                If inLineText = getDeclaration OrElse Not symbol.GetCSharpOption("ExplicitInterfaceImplementation") Then
                    If String.IsNullOrEmpty(byRefText) Then byRefText = symbol.ScopeText().TrimEnd() & " "
                    AppendCode(propertyText, "§n§0§4void set_§1(§2, §3 value)§n§t{§n", byRefText, nameText, paramListText, typeText, unitText)
                    If byRefText.StartsWith("public") Then
                        AppendCode(InterfaceCode, "void set_§0(§1, §2 value);§n", nameText, paramListText, typeText)
                    End If
                Else
                    ' In the explicit interface form ".set_" is inserted after the dot of the
                    ' qualified name, and parts(0) supplies the type of value.
                    Dim parts = inLineText.Split(" "c)
                    AppendCode(propertyText, "§nvoid §0(§1, §2 value)§n§t{§n", parts(1).Replace(".", ".set_"), paramListText, parts(0))
                End If
            End If
            ' OLE_OPTEXCLUSIVE properties call the runtime helper first, passing the value
            ' parameter and the property name.
            If EqualStrings(symbol.TypeName, "OLE_OPTEXCLUSIVE") Then
                AppendCode(propertyText, _
                    "§tVB6Utils.ProcessOleOptExclusiveProperty(this, §0, ""§1"");§n", _
                    parameterSymbol.NetName, symbol.NetName)
            End If
            ' Only a Let (or a preserved Let/Set split) uses the Let body; only a Set uses the Set
            ' body. When both exist, the choice is made at run time by testing IsObject on the
            ' value parameter.
            If setSymbol Is Nothing OrElse preserveLetAsSet Then
                AppendCode(propertyText, 2, "§0§1", letText, propData.LetCode)
                AppendCode(propertyText, 1, "}§n")
            Else
                If letSymbol Is Nothing Then
                    AppendCode(propertyText, 2, "§0§1", setScopeText, propData.SetCode)
                    AppendCode(propertyText, 1, "}§n")
                Else
                    AppendCode(propertyText, 2, "if (!§h.IsObject(§0))§n{§n", parameterSymbol.NetName)
                    AppendCode(propertyText, 1, "§0§1", letText, propData.LetCode)
                    AppendCode(propertyText, 2, "}§nelse§n{§n")
                    AppendCode(propertyText, 1, "§0§1", setScopeText, propData.SetCode)
                    AppendCode(propertyText, 1, "§t}§n}§n")
                End If
            End If
        End If
        If Not generateGetSetMethods Then AppendCode(propertyText, "}§n")


        ' The Set body becomes setobj_Name(index params, Type setParam), with the scope chosen the
        ' same way as for set_.
        If preserveLetAsSet Then
            If String.IsNullOrEmpty(byRefText) Then byRefText = symbol.ScopeText().TrimEnd() & " "
            Dim paramList As String = IIF(paramListText.Length > 0, paramListText & ", ", "")
            AppendCode(propertyText, "§n§0void setobj_§1(§2§3 §4)§n{§n", byRefText, nameText, paramList, typeText, setSymbol.LastParameter.Name)
            AppendCode(propertyText, 1, propData.SetCode)
            AppendCode(propertyText, "}§n")
            If byRefText.StartsWith("public") Then
                AppendCode(InterfaceCode, "void setobj_§1(§2§3 §4);§n", _
                    byRefText, nameText, paramList, typeText, setSymbol.LastParameter.Name)
            End If
        End If

        ' A designer-hosted Boolean Locked property also gets a Locked6 wrapper that forwards to
        ' Locked.
        If symbol.Name = "Locked" AndAlso symbol.TypeName = "Boolean" AndAlso ProjectItem.HasDesigner Then
            AppendCode(propertyText, "§n// The Locked6 property is necessary because Locked conflicts with the .NET ambient property§n" &
                       "public bool Locked6§n{§n§tget{ return this.Locked; }§n§tset{ this.Locked = value; }§n}§n§n")
        End If

        Dim colorText As String = ""
        ' For a serialized OLE_COLOR property with a default, the name is tried as given, then
        ' under ColorConstants, then under SystemColorConstants. The first translation found
        ' becomes the ShouldSerialize/Reset default.
        If EqualStrings(propData.Symbol.TypeName, "OLE_COLOR") AndAlso PropertyIsSerialized(propData, colorText, False) AndAlso _
           colorText.Length > 0 Then
            Dim netColorText As String = TranslateHelpers.TranslateVB6ColorConstant(colorText)
            If netColorText Is Nothing Then netColorText = TranslateHelpers.TranslateVB6ColorConstant("VBRUN.ColorConstants." & colorText)
            If netColorText Is Nothing Then netColorText = TranslateHelpers.TranslateVB6ColorConstant("VBRUN.SystemColorConstants." & colorText)
            If netColorText IsNot Nothing Then
                Dim attributeText As String = OutputCode.FormatCode( _
                    "[§0EditorBrowsable(§0EditorBrowsableState.Never)]§n", SimplifyNamespace("System.ComponentModel"))
                ' new is added for these names so the generated ShouldSerialize/Reset members hide
                ' the same-named base members.
                Dim newText As String = IIF(IsAnyOf(symbol.NetName, "BackColor", "ForeColor", "FillColor", "ScaleLeft", "ScaleTop", _
                                                    "ScaleWidth", "ScaleHeight"), "new ", "")
                AppendCode(propertyText, _
                    "§n §0public §1bool ShouldSerialize§2()§n{§n§treturn !this.§2.Equals(§3);§n}§n§n", _
                    attributeText, newText, symbol.NetName, netColorText)
                AppendCode(propertyText, _
                    "§0public §1void Reset§2()§n{§n§tthis.§2 = §3;§n}§n§n", _
                    attributeText, newText, symbol.NetName, netColorText)
            End If
        End If

        Return staticCode & propertyText.ToString

    End Function

    ''' <summary>
    ''' Looks up COM IDs by symbol name and returns "" when the project has none. Enums and types
    ''' get a Guid with the class ID, and useInterfaceID gives a Guid with the interface ID.
    ''' Otherwise a ComClass attribute is built with the class, interface and events IDs, leaving
    ''' the interface ID blank when omitInterfaceID is set.
    ''' </summary>
    Private Function GenerateComCompatibilityAttributeCS(ByVal symbol As VBSymbol, Optional ByVal omitInterfaceID As Boolean = False, _
                                                       Optional ByVal useInterfaceID As Boolean = False) As String

        Dim classInfo As VBProject.ComClassInfo = Nothing

        Project.ComClassInfos.TryGetValue(symbol.Name, classInfo)

        If classInfo Is Nothing Then Return ""

        Dim interfaceText As String
        Dim ret As String
        If symbol.IsKindOf(SymbolKind.Enum, SymbolKind.Type) Then
            ret = OutputCode.FormatCode("[§0Guid(""§1"")] §n", SimplifyNamespace("System.Runtime.InteropServices"), classInfo.ClassID)
        ElseIf useInterfaceID Then
            ret = OutputCode.FormatCode("[§0Guid(""§1"")] §n", SimplifyNamespace("System.Runtime.InteropServices"), classInfo.InterfaceID)
        Else
            interfaceText = IIF(omitInterfaceID, "", classInfo.InterfaceID)
            ret = OutputCode.FormatCode("[ComClass(""§0"", ""§1"", ""§2"")] §n", classInfo.ClassID, interfaceText, classInfo.EventsID)
        End If

        Return ret

    End Function

    ''' <summary>
    ''' A property that is not serialized is hidden from the designer. Otherwise Text is explicitly
    ''' made visible, and a DefaultValue is added when PropertyIsSerialized supplies a default.
    ''' </summary>
    Private Function GenerateSerializationAttributesCS(ByVal propData As VBPropertyData) As String

        Dim defaultText As String = ""
        If Not PropertyIsSerialized(propData, defaultText, True) Then
            Return OutputCode.FormatCode("[§0Browsable(false)]§n[§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Hidden)]§n", _
                SimplifyNamespace("System.ComponentModel"))
        Else
            Dim ret As String = ""
            If IsAnyOf(propData.Symbol.Name, "Text") Then
                ret = OutputCode.FormatCode("[§0Browsable(true)]§n[§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Visible)]§n", _
                    SimplifyNamespace("System.ComponentModel"))
            End If
            If defaultText.Length > 0 Then ret &= OutputCode.FormatCode("[§0DefaultValue(§1)]§n", SimplifyNamespace("System.ComponentModel"), defaultText)
            Return ret
        End If

    End Function


    ''' <summary>
    ''' Finds the user control's WriteProperties method, whose body ends at the first "}" standing
    ''' at a line end, and captures the property-bag parameter name. Code without that method is
    ''' returned untouched.
    ''' </summary>
    Private Function ProcessDefaultValueAttributesCS(ByVal code As String) As String

        Dim codeMatch As Match = Regex.Match(code, _
            "\bvoid\s+(UserControl|UserDocument)_WriteProperties\((ref )?\s*VB6PropertyBag\s*(?<var>\w+)\)\r?\n(?<code>.+?)}\r?\n", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not codeMatch.Success Then Return code

        Dim pbName As String = codeMatch.Groups("var").Value
        ' The leading newline lets the first statement match the "\n\s*" anchor used by the loop
        ' pattern.
        Dim fullCode As String = vbCrLf & codeMatch.Groups("code").Value
        Dim defaultValue As String
        ' The third WriteProperty argument is taken as the default. For example,
        ' pb.WriteProperty("Caption", m_Caption, "Label1"); records Caption -> "Label1", while
        ' calls with only two arguments record nothing.
        For Each codeMatch In Regex.Matches(fullCode, "\n\s*" & pbName & _
            "\.WriteProperty\(""(?<prop>\w+)"",\s*\S+(,\s*(?<default>[^)]+))?\);", RegexOptions.IgnoreCase)
            Dim name As String = codeMatch.Groups("prop").Value
            defaultValue = codeMatch.Groups("default").Value
            ' The dictionary outlives this call, so the first default recorded for a name wins and
            ' later duplicates are ignored.
            If defaultValue.Length > 0 AndAlso Not propertyDefaultValues.ContainsKey(name) Then
                propertyDefaultValues.Add(name, defaultValue)
            End If
        Next

        Return Regex.Replace(code, "\[(?<namespace>System\.ComponentModel\.)?DefaultValue\(%(?<prop>\w+)%\)\]\r?\n", _
            AddressOf Me.ProcessDefaultValueAttributesCS_CBK)

    End Function

    ''' <summary>
    ''' Keeps the namespace prefix exactly as it was matched. With no recorded default, the whole
    ''' attribute line, including its newline, is removed.
    ''' </summary>
    Private Function ProcessDefaultValueAttributesCS_CBK(ByVal ma As Match) As String

        Dim prop As String = ma.Groups("prop").Value
        If propertyDefaultValues.ContainsKey(prop) Then
            Return OutputCode.FormatCode("[§0DefaultValue(§1)]§n", ma.Groups("namespace").Value, propertyDefaultValues(prop))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The template placeholders are §0 for the namespace prefix, §1 for unmanagedType, §2 for the
    ''' converted sizeConst and §3 for the array subtype. For example, ByValArray with sizeConst 10
    ''' and an Integer element gives MarshalAs(UnmanagedType.ByValArray, SizeConst=10,
    ''' ArraySubType=UnmanagedType.I2).
    ''' </summary>
    Private Function GenerateMarshalAsAttributeCS(ByVal unmanagedType As String, Optional ByVal sizeConst As String = Nothing, _
                                                Optional ByVal elementSymbol As VBSymbol = Nothing) As String

        Dim text As String = ""
        Dim typeText As String = ""
        If sizeConst IsNot Nothing Then
            text &= ", SizeConst=§2"
            sizeConst = ConvertConstantExpressionCS(sizeConst, False)
        End If
        If elementSymbol IsNot Nothing Then
            Select Case elementSymbol.TypeName.ToLower
                Case "boolean" : typeText = "VariantBool"
                Case "byte" : typeText = "U1"
                Case "integer" : typeText = "I2"
                Case "long" : typeText = "I4"
                Case "single" : typeText = "R4"
                Case "double" : typeText = "R8"
                Case "currency" : typeText = "Currency"
                Case "string" : typeText = "BStr"
                Case "object" : typeText = "IDispatch"
                Case "variant" : typeText = "Struct"
            End Select
            ' Element types not in the list produce no ArraySubType clause.
            If typeText.Length > 0 Then text &= ", ArraySubType=§0UnmanagedType.§3"
        End If

        text = "[§0MarshalAs(§0UnmanagedType.§1" & text & ")]§n"
        Dim ret As String = OutputCode.FormatCode(text, SimplifyNamespace("System.Runtime.InteropServices"), unmanagedType, sizeConst, typeText)
        Return TranslateHelpersCS.ConvertAttributeTextCS(ret)

    End Function

    ''' <summary>
    ''' Generates code for 2 implicit conversion operators: from and to VB6Variant.
    ''' </summary>
    Private Function GenerateVariantConversionOperatorsCS(ByVal symbol As VBSymbol) As String

        Dim ret As String = ""
        ' Symbols that do not support variant conversion get an empty string. Otherwise, for a
        ' class Customer, both operators delegate to VB6Variant.ConvertToType<Customer> and
        ' ConvertFromType<Customer>.
        If symbol.SupportsVariantConversion(True) Then
            Dim item As VBProjectItem = symbol.GetProjectItem(False)
            Dim thisText As String = IIF(item.IsForm OrElse item.RendersAsUserControl, "new ", "")
            ret = OutputCode.FormatCode( _
                "§n#region Conversions to/from VB6Variant§n§n§n" & _
                "§tpublic static implicit operator §0(VB6Variant var)§n" & _
                "§t{§n§t§treturn VB6Variant.ConvertToType<§0>(var);§n§t}§n§n" & _
                "§tpublic static implicit operator VB6Variant(§0 obj)§n" & _
                "§t{§n§t§treturn VB6Variant.ConvertFromType<§0>(obj);§n§t}§n§n§n" & _
                "#endregion§n§n", _
                symbol.NetNameWithClassSuffix(Nothing), thisText)
        End If
        Return ret

    End Function

    ''' <summary>
    ''' Records every parameter's default in a VB6Annotation, but only for externally accessible
    ''' members whose last parameter is optional. For (a As Integer, Optional b As Integer = 5), if
    ''' the converted texts are "int a" and "int b = 5", the values are joined as "null ,5".
    ''' </summary>
    Private Function GenerateAnnotationAttributeCS(ByVal symbol As VBSymbol) As String

        If symbol.ParametersCount = 0 OrElse Not symbol.LastParameter.IsOptionalParameter() Then Return ""
        If Not symbol.CanBeAccessedFromOutside Then Return ""

        Dim values() As String

        ReDim values(symbol.ParametersCount - 1)
        For i As Integer = 0 To values.Length - 1
            Dim parameter As VBSymbol = symbol.Parameters(i)
            Dim text As String = ConvertSymbolCS(parameter, "", True)
            Dim pos As Integer = text.IndexOf("=")
            If pos < 0 Then
                values(i) = "null"
            Else
                values(i) = text.Substring(pos + 1).Trim
                ' A DateConst wrapper is stripped so that only the literal remains.
                values(i) = Regex.Replace(values(i), "^" & TranslateHelpers.VB6HelpersClassName & ".\DateConst\((?<val>.+?)\)$", "${val}")
                ' The Missing marker is rewritten to its MissingValue member.
                If values(i) = TranslateHelpers.VB6HelpersClassName & ".Missing" Then
                    values(i) &= "Value"
                End If
            End If
        Next

        Return OutputCode.FormatCode("[VB6Annotation(ParamDefaultValues = new object[]{§0})]§n", String.Join(" ,", values))

    End Function

End Class
