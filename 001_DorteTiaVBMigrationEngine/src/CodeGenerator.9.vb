' Generates the VB.NET text for migrated properties and for the attributes placed on members: COM
' class and Guid, DispId, MarshalAs, EditorBrowsable, designer serialization and DefaultValue. It
' also generates VB6Variant conversion operators. Most entry points return the C# counterpart
' instead when TranslateHelpers.UseCSharp is set. GeneratePropertyCode merges a VB6 Get/Let/Set
' trio into one property and calls the attribute helpers as it builds the text. Serialization
' defaults cross two passes: PropertyIsSerialized reads the VB6 WriteProperties sub and may emit a
' %Name% placeholder. Later, ProcessDefaultValueAttributes scans the generated WriteProperties,
' fills the shared propertyDefaultValues dictionary and swaps each placeholder for the collected
' default.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

#Region "Language-specific parts"

    ''' <summary>
    ''' Builds the whole property in this order: remarks, description, attributes, header, Get
    ''' block, Set block, End Property, then optional extras. The Set accessor is emitted only when
    ''' resultSymbol is set, that is when a Let or Set exists; its value parameter is the last
    ''' parameter of that accessor.
    ''' </summary>
    Private Function GeneratePropertyCode(propData As VBPropertyData) As String

        If TranslateHelpers.UseCSharp Then
            Return GeneratePropertyCodeCS(propData)
        End If

        Dim symbol As VBSymbol = propData.Symbol
        Dim propertyType As String
        Dim arguments As String

        Dim letScope As SymbolScope

        Dim modifier As String
        Dim netName As String
        Dim funcHeader As String

        Dim emptyAccessor As String
        Dim paramsText As String
        Dim property_get As VBSymbol = propData.GetSymbol
        Dim property_let As VBSymbol = propData.LetSymbol
        Dim property_set As VBSymbol = propData.SetSymbol

        Dim resultSymbol As VBSymbol = Nothing
        Dim code As StringBuilder
        Dim commentText As String = ""
        Dim getComments As String = ""
        Dim letCommentText As String = ""
        Dim setComments As String = ""
        Dim setCode As String
        Dim comments As String

        Dim arrayParameters As Boolean

        ' The unused-member remark always goes into the property text; when block removal mode is
        ' On it is also written straight to CodeBuilder at the current indent level.
        commentText += GetUnusedMemberWarning(symbol, Nothing, False, CurrentBlockRemoveMode)
        If CurrentBlockRemoveMode = MigrationMode.On Then
            OutputCode.AppendCode(CodeBuilder, CodeIndentLevel, commentText)
        End If

        ' Processing the parameters
        ' get
        If property_get IsNot Nothing Then
            CheckPropertyParameters(property_get, VB6WarningID.ParameterizedProperty, getComments, symbol)
        End If
        ' let
        If property_let IsNot Nothing Then
            ' The last parameter of Let is the assigned value, so it becomes the parameter of the
            ' .NET Set accessor, and Let's scope becomes the Set accessor's scope.
            letScope = property_let.Scope
            resultSymbol = property_let.LastParameter
            CheckPropertyParameters(property_let, VB6WarningID.ParameterizedPropertyLet, letCommentText, symbol)
        End If

        ' set
        If property_set IsNot Nothing Then
            CheckPropertyParameters(property_set, VB6WarningID.ParameterizedProperty, setComments, symbol)
            Dim setParameter As VBSymbol = property_set.LastParameter
            ' With Set alone, Set supplies both the scope and the value parameter; with both
            ' present, Let's parameter is kept.
            If property_let Is Nothing Then
                letScope = property_set.Scope
                resultSymbol = setParameter
            Else
                ' When Let and Set differ in scope, the more visible of the two is used for the
                ' single .NET setter and a remark records the mismatch.
                If property_set.Scope <> letScope Then
                    letScope = VBSymbol.HigherVisibilityScope(letScope, propData.SetSymbol.Scope)
                    setComments += VBWarning.GetRemarkText(symbol, VB6WarningID.LetAndSetHaveDifferentVisibility, 2)
                End If
                ' The test is on parameter names only. Set's body still uses its own name, so a
                ' Dim aliases it to Let's parameter at the top of the Set branch: Let(vNew) with
                ' Set(oNew) yields "Dim oNew As <type> = vNew".
                If resultSymbol.Name <> setParameter.Name Then
                    setComments += VBWarning.GetRemarkText(symbol, VB6WarningID.LetAndSetHaveDifferentTypes, 2, resultSymbol.Name, setParameter.Name)
                    setComments += OutputCode.FormatCode("§t§tDim §1 As §2 = §0§n", resultSymbol.Name, setParameter.Name, ConvertSymbolType(resultSymbol, False, False, False))
                End If
            End If
        End If

        ' The getter decides whether VB6 arrays are kept; without a getter the value parameter
        ' decides. When set, the flag is copied onto the property symbol itself.
        arrayParameters = False
        If property_get IsNot Nothing Then
            arrayParameters = property_get.TestModifiers(SymbolModifiers.UseVB6Array)
        ElseIf resultSymbol IsNot Nothing Then
            arrayParameters = resultSymbol.TestModifiers(SymbolModifiers.UseVB6Array)
        End If

        If arrayParameters Then
            ' if the property uses VB6 arrays, the parameters are preserved also for the getter
            symbol.SetModifiers(SymbolModifiers.UseVB6Array)
        End If

        ' Processing declaration parts
        emptyAccessor = ""
        paramsText = ""
        ' emptyAccessor holds the getter's scope text only when it differs from the property's
        ' scope, and is later placed before "Get"; paramsText does the same for the setter with
        ' the scope name plus a space, e.g. a Public property with a Private Let gives "Private ".
        If property_get IsNot Nothing Then
            emptyAccessor = If(propData.GetSymbol.Scope <> symbol.Scope, propData.GetSymbol.ScopeText, "")
        End If

        If resultSymbol IsNot Nothing Then
            paramsText = If(letScope <> symbol.Scope, letScope.ToString() + " ", "")
        End If

        ' property modifiers
        modifier = ""
        ' "Default" is written only for members that are both the default member and a valid
        ' default property; any other default member just gets a remark.
        If symbol.IsDefaultMember(False) Then
            If symbol.IsDefaultProperty() Then
                modifier = "Default "
            Else
                commentText += VBWarning.GetRemarkText(symbol, VB6WarningID.MisusageOfDefaultMember, 1)
            End If
        End If

        netName = symbol.NetName
        ' The type comes from the property symbol; when that type was inferred it is replaced
        ' below by the getter's converted type.
        propertyType = ConvertSymbolType(symbol, False, False, False)
        If property_get IsNot Nothing AndAlso ProjectItem.InferredTypes.ContainsKey(property_get.GetReturnSymbol()) Then
            commentText += VBWarning.GetRemarkText(Nothing, VB6WarningID.InferredType, 0, netName)
        End If

        code = New StringBuilder
        code.Append(commentText)

        ' Comments in VBSymbol
        code.Append(GenerateDescriptionText(symbol.Name))

        ' attributes such as ComCompatibleAttribute or ComVisibleAttribute
        code.Append(GenerateCustomAttributes(symbol, False))

        ' DISPID attribute
        code.Append(GenerateDispIdAttribute(symbol, False))

        ' Add the OLE bindable properties
        If ProjectItem.BindableProperties.Contains(symbol.Name) Then
            OutputCode.AppendCode(code, "<§0Bindable(§0BindableSupport.Yes)> _§n",
                               SimplifyNamespace("System.ComponentModel"))
        End If

        ' add the Browsable and Hidden attribute
        OutputCode.AppendCode(code, GenerateHiddenAttribute(symbol))

        ' properties appear in the designer only for UserControls and Forms
        If ProjectItem.RendersAsUserControl() Then
            ' check to see whether the property is hidden in the designer
            If propData.GetModifiersText(False) <> "" OrElse
                ProjectItem.RuntimeOnlyProperties.Contains(symbol.Name) OrElse
                emptyAccessor <> "" OrElse paramsText <> "" Then
                ' In controls and forms the property is hidden from the designer when it carries
                ' modifiers, is listed as runtime-only, or either accessor has its own scope;
                ' otherwise GenerateSerializationAttributes decides.
                OutputCode.AppendCode(code, "<§0Browsable(False)> _§n<§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Hidden)> _§n",
                    SimplifyNamespace("System.ComponentModel"))
            Else
                ' Properties that get serialized
                OutputCode.AppendCode(code, GenerateSerializationAttributes(propData))
            End If
        End If

        ' deal with properties with assignment kind
        arguments = ""
        ' Properties that must keep the VB6 assignment kind get an extra optional _assignmentKind
        ' parameter defaulting to Let, preceded by a comma only when other parameters exist; the
        ' Set body branches on it when both Let and Set exist.
        If symbol.MustPreserveAssignmentKind() Then
            If symbol.ParametersCount > 0 Then arguments = ", "
            arguments += OutputCode.FormatCode("Optional ByVal _assignmentKind As §0 = §0.Let",
                                               GetType(DorteTia.VB6Library.PropertyAssignmentKind).Name)
        End If

        If property_get IsNot Nothing Then
            If ProjectItem.InferredTypes.ContainsKey(symbol) Then propertyType = ConvertSymbolType(property_get, False, False, False)
            ' if the getter returns an array, add the braces
            If property_get.IsArray() AndAlso Not arrayParameters AndAlso Not Regex.IsMatch(propertyType, "\(,*\)$") Then
                propertyType += "()"
            End If
        End If

        ' Declaration of the property
        funcHeader = OutputCode.FormatCode("§0§1§2§3Property §4(§5§6) As §7", modifier, symbol.ScopeText, GetShadowsPrefix(netName), propData.GetModifiersText(False), netName, ConvertSymbolList(symbol.Parameters, Nothing), arguments, propertyType)
        code.Append(funcHeader)


        ' Only the copy in funcHeader is rewritten; code already holds the original header. The
        ' leading "Default " (8 characters) and "Public " (7 characters) are cut off and the
        ' accessor-aware modifiers are prefixed before the copy is passed on.
        If emptyAccessor <> "" OrElse paramsText <> "" Then
            If funcHeader.StartsWith("Default ") Then funcHeader = funcHeader.Substring(8).TrimStart()
            If funcHeader.StartsWith("Public ") Then funcHeader = funcHeader.Substring(7).TrimStart()

            funcHeader = propData.GetModifiersText(True) + funcHeader

        End If

        ' setCode is the Implements or Handles suffix; it is appended after the header line below
        ' unless it is moved onto an alias.
        setCode = GenerateImplementsOrHandles(symbol, funcHeader)

        ' A public property of a ClassAndInterface item is hidden when one accessor has its own
        ' scope. With no parameters, a private _Aliased wrapper exposes the remaining public half
        ' and takes over the Implements/Handles suffix. Parameterized properties, or properties
        ' whose accessors both have their own scope, get only the remark.
        If ProjectItem.RenderMode = ClassRenderMode.ClassAndInterface AndAlso symbol.IsPublic() Then
            ' Private Dispatching class cannot contain a public Property
            If emptyAccessor <> "" OrElse paramsText <> "" Then
                Dim hiddenMemberwarningId As VB6WarningID = VB6WarningID.PublicMemberHasBeenHided
                If symbol.ParametersCount > 0 Then
                    hiddenMemberwarningId = VB6WarningID.PublicParamterizedMemberHasBeenHided
                ElseIf emptyAccessor = "" Then
                    ' Property get is public but set is private
                    code.Insert(0, OutputCode.FormatCode("Private ReadOnly Property §0_Aliased() As §1§2§n§tGet§n§t§tReturn §0§n§tEnd Get§nEnd Property§n§n", symbol.NetName, ConvertSymbolType(symbol, False, False, False), setCode))

                ElseIf paramsText = "" Then
                    ' Property get is private but set is public
                    code.Insert(0, OutputCode.FormatCode("Private WriteOnly Property §0_Aliased() As §1§2§n§tSet(ByVal Value As §1)§n§t§t§0 = Value§n§tEnd Set§nEnd Property§n§n", symbol.NetName, ConvertSymbolType(symbol, False, False, False), setCode))
                End If

                ' Inserted at position 0 after the alias, so the remark ends up above the alias
                ' wrapper and the property.
                code.Insert(0, VBWarning.GetRemarkText(symbol, hiddenMemberwarningId, 0, symbol.NetName, ProjectItem.Name))
                setCode = ""
            End If
        End If

        OutputCode.AppendCode(code, "§0§n", setCode)

        ' Processing the property getter
        If property_get IsNot Nothing Then
            ' reads the property
            comments = GenerateReturnValueInitialization(symbol) + GenerateFixOptionalParameter(symbol)
            ' The Get block holds the accessor's scope prefix, Get-parameter remarks, return-value
            ' initialization, the optional-parameter fix and then the migrated getter body.
            OutputCode.AppendCode(code, "§t§0Get§n§1§2§3§tEnd Get§n", emptyAccessor, getComments, comments, propData.GetCode)
        End If

        ' Processing the property setter
        If resultSymbol IsNot Nothing Then
            ' writes the property
            Dim acceptedType As String
            Dim dimensions As String = ""
            ' A trailing parenthesized part is split off unless VB6 arrays are kept. With
            ' "String()", the name becomes "String" and the dimensions "()". A parameter "ByVal
            ' v() As String" then already ends with "() As String" and is kept.
            Dim match As Match = Regex.Match(propertyType, "^(?<name>.+)(?<par>\(.*\))$")


            If match.Success AndAlso Not arrayParameters Then
                propertyType = match.Groups("name").Value
                dimensions = match.Groups("par").Value
            End If
            acceptedType = ConvertSymbol(resultSymbol, "")
            ' Otherwise everything after "As" is replaced, so "ByVal newValue As Object" becomes
            ' "ByVal newValue As String" when the property type is String.
            If acceptedType.EndsWith(dimensions + " As " + propertyType) = False Then
                acceptedType = Regex.Replace(acceptedType, "(?<=\bAs\s+).+$", propertyType, RegexOptions.IgnoreCase)
            End If
            OutputCode.AppendCode(code, "§t§0Set(§1)§n", paramsText, acceptedType)
            OutputCode.AppendCode(code, 1, GenerateFixOptionalParameter(symbol))

            ' manages Ole_Exclusive property
            If Functions.EqualStrings(symbol.TypeName, "OLE_OPTEXCLUSIVE") Then
                ' OLE_OPTEXCLUSIVE properties call the VB6Utils helper with the value parameter
                ' and the property name before the setter body.
                OutputCode.AppendCode(code, "§tVB6Utils.ProcessOleOptExclusiveProperty(Me, §0, ""§1"")§n", resultSymbol.Name, symbol.NetName)
            End If
            ' Let only or Set only emit that body directly. With both, the branch is picked at run
            ' time: by IsObject6 on the value when no assignment-kind argument exists, otherwise
            ' by comparing _assignmentKind to Let; both bodies are indented one level.
            If property_set Is Nothing Then
                ' no Set part
                OutputCode.AppendCode(code, "§0§1", letCommentText, propData.LetCode)
            ElseIf property_let Is Nothing Then
                ' no Let part
                OutputCode.AppendCode(code, "§0§1", setComments, propData.SetCode)
            Else
                ' Both Let and Set part are defined
                If arguments.Length = 0 Then
                    OutputCode.AppendCode(code, 0, "§t§tIf Not IsObject6(§0) Then§n", resultSymbol.Name)
                Else
                    OutputCode.AppendCode(code, 0, "§t§tIf _assignmentKind = §0.Let Then§n", GetType(DorteTia.VB6Library.PropertyAssignmentKind).Name)
                End If

                OutputCode.AppendCode(code, 1, "§0§1", letCommentText, propData.LetCode)
                OutputCode.AppendCode(code, 0, "§tElse§n")
                OutputCode.AppendCode(code, 1, "§0§1", setComments, propData.SetCode)
                OutputCode.AppendCode(code, 0, "§tEnd If§n")
            End If

            OutputCode.AppendCode(code, "§tEnd Set§n")
        End If

        ' A Boolean property named Locked on an item with a designer is followed by a Locked6
        ' property that forwards to Locked in both directions.
        OutputCode.AppendCode(code, "End Property§n")

        ' Manage Locked property
        If symbol.Name = "Locked" AndAlso symbol.TypeName = "Boolean" AndAlso ProjectItem.HasDesigner Then
            ' Locked property cannot be overridden in .NET so ...
            OutputCode.AppendCode(code, "§n' The Locked6 property is necessary because Locked conflicts with the .NET ambient property§n" +
                            "Public Property Locked6() As Boolean§n" +
                            "§tGet§n§t§tReturn Me.Locked§n§tEnd Get§n§tSet(ByVal value As Boolean)§n§t§tMe.Locked = value§n§tEnd Set§nEnd Property§n§n")
        End If

        ' Manage ShouldSerialize and Reset for properties of Color type
        Dim defaultValue As String
        defaultValue = ""
        ' Runs only for OLE_COLOR properties that PropertyIsSerialized reports as serialized with
        ' a non-empty real default (not a placeholder).
        If Functions.EqualStrings(propData.Symbol.TypeName, "OLE_COLOR") AndAlso PropertyIsSerialized(propData, defaultValue, False) AndAlso defaultValue.Length > 0 Then
            ' is there a predefined default value?
            Dim translatedValue As String
            Dim attributeText As String
            Dim shouldSerializeParams As String
            ' The default is tried as written, then prefixed with the ColorConstants path, then
            ' with the SystemColorConstants path; the first non-Nothing translation wins, and if
            ' all three fail nothing more is emitted.
            translatedValue = TranslateHelpers.TranslateVB6ColorConstant(defaultValue)
            If translatedValue Is Nothing Then translatedValue = TranslateHelpers.TranslateVB6ColorConstant("VBRUN.ColorConstants." & defaultValue)
            If translatedValue Is Nothing Then translatedValue = TranslateHelpers.TranslateVB6ColorConstant("VBRUN.SystemColorConstants." & defaultValue)
            If translatedValue IsNot Nothing Then
                ' if yes, add the code to manage the object
                attributeText = OutputCode.FormatCode("<§0EditorBrowsable(§0EditorBrowsableState.Never)> _§n", SimplifyNamespace("System.ComponentModel"))

                ' For the listed names the generated ShouldSerialize and Reset members get the
                ' Shadows modifier; both compare to or assign the translated color.
                shouldSerializeParams = Functions.IIF(Functions.IsAnyOf(symbol.NetName, "BackColor", "ForeColor",
                    "FillColor", "ScaleLeft", "ScaleTop", "ScaleWidth", "ScaleHeight"), "Shadows ", "")
                OutputCode.AppendCode(code, "§n §0Public §1Function ShouldSerialize§2() As Boolean§n§tReturn Not Me.§2.Equals(§3)§nEnd Function§n§n",
                    attributeText, shouldSerializeParams, symbol.NetName, translatedValue)
                OutputCode.AppendCode(code, "§0Public §1Sub Reset§2()§n§tMe.§2 = §3§nEnd Sub§n§n",
                    attributeText, shouldSerializeParams, symbol.NetName, translatedValue)
            End If
        End If

        Return code.ToString()

    End Function


    ''' <summary>
    ''' Returns "" when Project.ComClassInfos has no entry for the symbol's name.
    ''' </summary>
    Private Function GenerateComCompatibilityAttribute(symbol As VBSymbol, Optional omitInterfaceID As Boolean = False, Optional useInterfaceID As Boolean = False) As String

        If TranslateHelpers.UseCSharp Then
            Return GenerateComCompatibilityAttributeCS(symbol, omitInterfaceID, useInterfaceID)
        End If

        Dim code As String
        Dim interfaceId As String

        Dim comInfo As VBProject.ComClassInfo = Nothing
        Project.ComClassInfos.TryGetValue(symbol.Name, comInfo)
        If comInfo Is Nothing Then
            ' if no information found, then return nothing
            Return ""
        End If
        ' Enums and Types get a Guid from ClassID; useInterfaceID gives a Guid from InterfaceID.
        ' Otherwise a ComClass attribute takes ClassID, InterfaceID (empty when omitInterfaceID)
        ' and EventsID.
        If symbol.IsKindOf(SymbolKind.Enum, SymbolKind.Type) Then
            code = OutputCode.FormatCode("<§0Guid(""§1"")> _§n", SimplifyNamespace("System.Runtime.InteropServices"), comInfo.ClassID)
        ElseIf useInterfaceID Then
            code = OutputCode.FormatCode("<§0Guid(""§1"")> _§n", SimplifyNamespace("System.Runtime.InteropServices"), comInfo.InterfaceID)
        Else
            interfaceId = Functions.IIF(omitInterfaceID, "", comInfo.InterfaceID)

            code = OutputCode.FormatCode("<ComClass(""§0"", ""§1"", ""§2"")> _§n", comInfo.ClassID, interfaceId, comInfo.EventsID)
        End If
        Return code
    End Function


    ''' <summary>
    ''' Calls PropertyIsSerialized in placeholder mode, so a DefaultValue written here may read
    ''' %Name% until ProcessDefaultValueAttributes resolves it.
    ''' </summary>
    Private Function GenerateSerializationAttributes(propData As VBPropertyData) As String

        Dim defaultValue As String = ""
        Dim code As String
        If PropertyIsSerialized(propData, defaultValue, True) = False Then
            ' if the property is NOT serialized
            Return OutputCode.FormatCode("<§0Browsable(False)> _§n<§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Hidden)> _§n", SimplifyNamespace("System.ComponentModel"))
        End If

        ' the property IS serialized
        code = ""
        ' Text properties are serialized, but they also get explicit Browsable(True) and Visible
        ' attributes.
        If Functions.IsAnyOf(propData.Symbol.Name, "Text") Then
            ' if the property is Text, we must explicitly show it in the designer
            code = OutputCode.FormatCode("<§0Browsable(True)> _§n<§0DesignerSerializationVisibility(§0DesignerSerializationVisibility.Visible)> _§n", SimplifyNamespace("System.ComponentModel"))
        End If
        If defaultValue.Length > 0 Then
            ' if a default value is available
            code += OutputCode.FormatCode("<§0DefaultValue(§1)> _§n", SimplifyNamespace("System.ComponentModel"), defaultValue)
        End If
        Return code
    End Function

    Private Function PropertyIsSerialized(propData As VBPropertyData, ByRef defaultValue As String, Optional getPlaceholder As Boolean = False) As Boolean

        Dim module_writeProperty As String
        Dim propName As String
        Dim match As Match
        Dim property_default As String
        Dim scalarType As Boolean
        Dim symbol As VBSymbol

        defaultValue = ""

        ' first, check a pragma
        Dim pragma As VBPragma = propData.Symbol.SearchPragma("designtimeserialization")
        If pragma Is Nothing OrElse CBool(pragma.Arguments(0)) = False Then Return True

        ' the pragma exists and is "designTimeSerialization(True)"
        Dim classPragma As VBPragma = ProjectItem.Symbol.SearchPragma("designtimeserialization")
        If classPragma IsNot pragma Then
            defaultValue = pragma.Arguments(1)
            If defaultValue.Length > 0 Then Return True
        End If

        propName = propData.Symbol.Name
        ' Apply Property Name Translation
        Dim propTranslation As String = ProjectItem.Symbol.GetTextPragma("translateproperties", "")
        If propTranslation.Length > 0 Then
            match = Regex.Match(propTranslation, "\b(?<newname>\w+)=" & propName & "\b", RegexOptions.IgnoreCase)
            If match.Success Then propName = match.Groups("newname").Value
        End If


        ' if the UserControl has no WriteProperties, the property is considered serialized
        match = Regex.Match(ProjectItem.SourceCode, "Sub\s+(UserControl|UserDocument)_WriteProperties\((ByVal|ByRef)?\s*(?<var>\w+)\s+As\s+PropertyBag\)", RegexOptions.IgnoreCase)
        ' Without a WriteProperties sub taking a PropertyBag, every property counts as serialized
        ' with no default.
        If match.Success = False Then Return True

        ' get the name of the PropertyBag param
        module_writeProperty = match.Groups("var").Value

        ' Matches the call form inside WriteProperties, e.g. Call pb.WriteProperty("Caption",
        ' m_Caption, "Label1"), capturing the optional third argument up to ")" as the default.
        match = Regex.Match(ProjectItem.SourceCode, "Sub\s+(UserControl|UserDocument)_WriteProperties.+?\n[ \t]*Call\s+" + module_writeProperty + "\.WriteProperty\(""" + propName + """,\s*.+?(,\s*(?<default>[^)]+?))?\).+?\bEnd Sub\b",
                            RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        If match.Success = False Then
            ' Fallback for the statement form without Call or parentheses, e.g. pb.WriteProperty
            ' "Caption", m_Caption, "Label1"; if neither form matches, the property is not
            ' serialized.
            match = Regex.Match(ProjectItem.SourceCode, "Sub\s+(UserControl|UserDocument)_WriteProperties.+?\n[ \t]*" + module_writeProperty + "\.WriteProperty\s+""" + propName + """,\s*[^, ]+(,\s*(?<default>\S+))?.+?\bEnd Sub\b",
               RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End If
        If match.Success = False Then
            ' the property is not serialized...
            Return False
        End If
        property_default = match.Groups("default").Value
        If property_default.Length <> 0 Then
            If getPlaceholder = False Then
                ' return the actual default value
                defaultValue = property_default
            Else
                ' return a placeholder
                ' NB replacement takes place only for Enum or scalar types
                scalarType = ParseHelpers.IsScalarVB6Type(propData.Symbol.TypeName)
                ' In placeholder mode only scalar VB6 types and enums found by FindTypeSymbol get
                ' a default; other types return True with an empty default.
                If scalarType = False Then
                    symbol = ProjectItem.FindTypeSymbol(propData.Symbol.TypeName, Nothing)
                    If symbol IsNot Nothing AndAlso symbol.Kind = SymbolKind.Enum Then scalarType = True
                End If
                If scalarType Then
                    ' The placeholder is the possibly translated name between percent signs, e.g.
                    ' "%Caption%", resolved later by ProcessDefaultValueAttributes.
                    defaultValue = OutputCode.FormatCode("%§0%", propName)
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Replace the placeholder with the actual default value
    ''' </summary>
    ''' <param name="code"></param>
    ''' <returns></returns>
    Private Function ProcessDefaultValueAttributes(code As String) As String

        If TranslateHelpers.UseCSharp Then
            Return ProcessDefaultValueAttributesCS(code)
        End If


        Dim defaultValue As String
        Dim match As Match
        Dim propertyBagVar As String

        ' find the WriteProperties method
        match = Regex.Match(code, "\bSub\s+(UserControl|UserDocument)_WriteProperties\((ByVal|ByRef)?\s*(?<var>\w+)\s+As\s+VB6PropertyBag\)\r?\n(?<code>.+?)\bEnd Sub\r?\n",
                                 RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ' Works on the generated code, whose WriteProperties takes a VB6PropertyBag. When that sub
        ' is absent, the code is returned unchanged and any placeholders stay in it.
        If match.Success = False Then Return code

        ' get the name of the PropertyBag param
        propertyBagVar = match.Groups("var").Value

        ' collect the default values of the written properties
        Dim writerCode As String = vbCrLf + match.Groups("code").Value

        Dim propName As String

        ' A line break is prepended to the sub body so the first WriteProperty statement also has
        ' the "\n" this pattern requires.
        For Each match In Regex.Matches(writerCode, "\n\s*(Call\s+)?" + propertyBagVar + "\.WriteProperty\(""(?<prop>\w+)"",\s*\S+(,\s*(?<default>[^)]+))?\)", RegexOptions.IgnoreCase)

            propName = match.Groups("prop").Value
            defaultValue = match.Groups("default").Value
            ' Only calls with a default argument are stored, and the first default stored for a
            ' name is kept because later duplicates are skipped.
            If defaultValue.Length > 0 AndAlso propertyDefaultValues.ContainsKey(propName) = False Then

                propertyDefaultValues.Add(propName, defaultValue)

            End If
        Next

        ' Each DefaultValue attribute holding a %Name% placeholder, with or without the
        ' System.ComponentModel prefix, is passed to the callback along with its line break.
        Return Regex.Replace(code, "<(?<namespace>System\.ComponentModel\.)?DefaultValue\(%(?<prop>\w+)%\)> _\r?\n", AddressOf ProcessDefaultValueAttributes_CBK)

    End Function

    ''' <summary>
    ''' The replaced text covers the whole attribute line including its line break.
    ''' </summary>
    Private Function ProcessDefaultValueAttributes_CBK(ma As Match) As String

        Dim namespaceText As String
        Dim prop As String
        prop = ma.Groups("prop").Value
        ' A known name rebuilds the attribute with its original namespace prefix and the collected
        ' default; an unknown name returns "", removing the placeholder line entirely.
        If propertyDefaultValues.ContainsKey(prop) Then
            ' restore the original default value
            namespaceText = ma.Groups("namespace").Value
            Return OutputCode.FormatCode("<§0DefaultValue(§1)> _§n", namespaceText, propertyDefaultValues(prop))
        End If
        ' not found
        Return ""

    End Function

    Private Function GenerateDispIdAttribute(symbol As VBSymbol, Optional insideInterface As Boolean = False) As String

        Dim dispId As String

        dispId = ""
        ' Non-public classes give DispId 0 only to the default member. COM-compatible public
        ' classes give none outside the interface. Other public classes use 0 for the default
        ' member and -4 for enumerators; all other members get none.
        If ProjectItem.IsPublicClass = False Then
            ' for non public classes only default members get the ID
            If symbol.IsDefaultMember(False) Then dispId = "0"

        ElseIf ProjectItem.MustPreserveCompatibility() AndAlso insideInterface = False Then
            ' no DispID for members outside of the interface of COM-compatible classes
        ElseIf symbol.IsDefaultMember(False) Then
            ' default dispid
            dispId = "0"

        ElseIf symbol.TestModifiers(SymbolModifiers.Enumerator) Then
            ' NewEnum dispid
            dispId = "-4"
        End If

        If dispId.Length > 0 Then
            dispId = OutputCode.FormatCode("<§0DispId(§1)> _§n", SimplifyNamespace("System.Runtime.InteropServices"), dispId)
            ' Inside an interface a tab is appended so the member line that follows keeps its
            ' indentation.
            If insideInterface Then
                dispId += vbTab
            End If
        End If
        Return TranslateHelpers.ConvertAttributeText(dispId)

    End Function

    ''' <summary>
    ''' Placeholders: §0 namespace, §1 unmanaged type, §2 SizeConst and §3 ArraySubType. The
    ''' optional parts are added to the template before formatting, so only the placeholders used
    ''' appear.
    ''' </summary>
    Private Function GenerateMarshalAsAttribute(unmanagedType As String, Optional sizeConst As String = Nothing, Optional elementSymbol As VBSymbol = Nothing) As String

        Dim arraySubType As String
        Dim param As String = ""


        Dim attribute As String
        arraySubType = ""
        If sizeConst IsNot Nothing Then param += ", SizeConst:=§2"

        If elementSymbol IsNot Nothing Then
            ' The element type name is compared in lower case, so "Integer" maps to I2. Names not
            ' listed add no ArraySubType. For example, ("ByValArray", "10", Integer element) gives
            ' MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.I2).
            Select Case elementSymbol.TypeName.ToLower()
                Case "boolean"
                    arraySubType = "VariantBool"
                Case "byte"
                    arraySubType = "U1"
                Case "integer"
                    arraySubType = "I2"
                Case "long"
                    arraySubType = "I4"
                Case "single"
                    arraySubType = "R4"
                Case "double"
                    arraySubType = "R8"
                Case "currency"
                    arraySubType = "Currency"
                Case "string"
                    arraySubType = "BStr"
                Case "object"
                    arraySubType = "IDispatch"
                Case "variant"
                    arraySubType = "Struct"
            End Select
            If arraySubType.Length > 0 Then
                param += ", ArraySubType:=§0UnmanagedType.§3"
            End If
        End If
        param = "<§0MarshalAs(§0UnmanagedType.§1" & param & ")> _§n"
        attribute = OutputCode.FormatCode(param, SimplifyNamespace("System.Runtime.InteropServices"), unmanagedType, sizeConst,
                                          arraySubType)

        Return TranslateHelpers.ConvertAttributeText(attribute)
    End Function

    ''' <summary>
    ''' Generate the VB6ObjectAttr compatibility attribute
    ''' </summary>
    ''' <param name="symbol"></param>
    ''' <returns></returns>
    Private Function GenerateVB6ObjectAttr(symbol As VBSymbol) As String

        ' ignore this attribute for ActiveX Exe projects
        ' and for non-public classes or members
        If Project.Kind <> ProjectKind.ActiveXExe AndAlso ProjectItem.Symbol.Scope = SymbolScope.Public AndAlso
           symbol.Scope = SymbolScope.Public Then

            ' Emitted only outside ActiveX Exe projects and only when both the class and the
            ' member are public; in every other case the result is "".
            Dim attributeName As String = GetType(DorteTia.VB6Library.VB6ObjectAttribute).Name
            Dim attributeText As String
            ' Removes the 9-character "Attribute" suffix, turning "VB6ObjectAttribute" into
            ' "VB6Object".
            attributeName = attributeName.Remove(attributeName.Length - 9)
            ' The argument is "<project NetName>.<member NetName>" with square brackets dropped
            ' from the member name.
            attributeText = OutputCode.FormatCode("<§0(""§1.§2"")> _§n", attributeName, Project.NetName, TranslateHelpers.DropSquareBrackets(symbol.NetName))
            Return TranslateHelpers.ConvertAttributeText(attributeText)

        End If
        Return ""
    End Function
    ''' <summary>
    ''' Generate the EditorBrowsable attribute for hidden members
    ''' </summary>
    ''' <param name="symbol"></param>
    ''' <returns></returns>
    Private Function GenerateHiddenAttribute(symbol As VBSymbol) As String

        Dim state As String
        Dim memberFlags As Integer

        ' Only the 64 and 1024 bits are looked at. 64 alone gives Never, 1024 alone gives
        ' Advanced, and both set (1088) or neither gives no attribute.
        memberFlags = ProjectItem.GetMemberFlagsValue(symbol)
        state = ""
        ' check 1024+64
        If (memberFlags And (1024 + 64)) = 64 Then
            state = "Never"
        ElseIf (memberFlags And (1024 + 64)) = 1024 Then
            ' ignore the case when both 64 and 1024 are set
            state = "Advanced"
        End If
        If state.Length > 0 Then
            state = OutputCode.FormatCode("<§0EditorBrowsable(§0EditorBrowsableState.§1)> _§n", SimplifyNamespace("System.ComponentModel"), state)
        End If
        Return TranslateHelpers.ConvertAttributeText(state)

    End Function

    ''' <summary>
    ''' Generate the implicit conversion operators from/to VB6Variant for user types
    ''' </summary>
    ''' <param name="symbol"></param>
    ''' <returns></returns>
    Private Function GenerateVariantConversionOperators(symbol As VBSymbol) As String

        If TranslateHelpers.UseCSharp Then
            Return GenerateVariantConversionOperatorsCS(symbol)
        End If

        Dim modifierText As String
        Dim mustShadow As Boolean
        Dim code As String
        code = ""
        ' Returns "" unless the symbol supports variant conversion; otherwise emits a region with
        ' one widening CType operator from VB6Variant and one to it.
        If symbol.SupportsVariantConversion(True) Then
            ' Implicit conversion from/to VB6Variant
            Dim symbolItem As VBProjectItem = symbol.GetProjectItem(False)
            ' Operators declared in a form or a control-rendered item get the Shadows modifier.
            mustShadow = symbolItem.IsForm OrElse symbolItem.RendersAsUserControl()

            modifierText = Functions.IIF(Of String)(mustShadow, "Shadows ", "")

            ' §0 is the type's name with its class suffix and §1 the optional Shadows modifier;
            ' both operators go through VB6Variant's generic ConvertToType and ConvertFromType.
            code = OutputCode.FormatCode("§n#Region ""Conversions to/from VB6Variant""§n§n§n" +
                    "§tPublic Shared §1Widening Operator CType(ByVal var As VB6Variant) As §0§n" +
                    "§t§tReturn VB6Variant.ConvertToType(Of §0)(var)§n§tEnd Operator§n§n" +
                    "§tPublic Shared §1Widening Operator CType(ByVal obj As §0) As VB6Variant§n" +
                    "§t§tReturn VB6Variant.ConvertFromType(Of §0)(obj)§n§tEnd Operator§n§n" +
                    "§n#End Region§n§n", symbol.NetNameWithClassSuffix(Nothing), modifierText)

        End If
        Return code

    End Function

#End Region


#Region "members moved from CodeGenerator (Core)"

#End Region


End Class
