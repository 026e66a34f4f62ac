Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator

   ''' <summary>
   ''' Checks for custom attributes declared in a symbol's NetAttribute entries.
   ''' </summary>
   ''' <param name="symbol">Symbol.</param>
   ''' <param name="sameLine">Indicates whether the attributes must be generated on the current line.</param>
   ''' <returns>Attributes.</returns>
   Private Function GenerateCustomAttributes(symbol As VBSymbol, Optional sameLine As Boolean = False) As String
      If TranslateHelpers.UseCSharp Then Return GenerateCustomAttributesCS(symbol, sameLine)

      Dim builder As New StringBuilder()
      For Each pragma As VBPragma In symbol.Pragmas
         If pragma.Name <> "addattribute" Then Continue For
         Dim attribText As String = pragma.Text
         If Not attribText.StartsWith("<") Then attribText = "<" & attribText
         If Not attribText.EndsWith(">") Then attribText &= ">"
         ' On a single line, attributes are separated by one space. Otherwise each attribute ends
         ' with a " _" line continuation so it sits above the declaration.
         If sameLine AndAlso builder.Length > 0 Then builder.Append(" ")
         builder.Append(attribText)
         If sameLine Then Continue For
         builder.AppendLine(" _")
      Next
      Return builder.ToString()
   End Function

   ''' <summary>
   ''' Ensures that all parameters of a property procedure are passed ByVal.
   ''' The processing is skipped for return value.
   ''' </summary>
   Private Sub CheckPropertyParameters(symbol As VBSymbol, warningId As VB6WarningID,
                                       ByRef warnings As String, Optional propSymbol As VBSymbol = Nothing)
      Dim paramSymb As VBSymbol
      ' Only the first ParametersCount entries of Symbols are parameters. Any parameter not
      ' already ByVal is switched to ByVal.
      For pc As Integer = 0 To symbol.ParametersCount - 1
         paramSymb = symbol.Symbols(pc)
         If Not paramSymb.TestModifiers(SymbolModifiers.ByVal) Then
            paramSymb.ClearModifiers(SymbolModifiers.ByRef)
            paramSymb.SetModifiers(SymbolModifiers.ByVal)
            ' A warning is issued only if the parameter was assigned in the body. With any warning
            ' ID other than HiddenByRefCodeChange, the last parameter is exempt, since it is the
            ' value parameter of the property procedure.
            If warningId = VB6WarningID.HiddenByRefCodeChange OrElse paramSymb IsNot symbol.LastParameter Then
               If paramSymb.IsAssigned Then
                  warnings &= VBWarning.GetRemarkText(symbol, warningId, 2, paramSymb.Name)
               End If
            End If
         End If
         ' When a companion property procedure is given, an optional parameter's default value is
         ' compared with the parameter at the same index there, and a mismatch produces a
         ' PropertyValueNotEqual remark.
         If propSymbol IsNot Nothing AndAlso paramSymb.IsOptionalParameter AndAlso
            Not Object.Equals(paramSymb.Value, propSymbol.Symbols(pc).Value) Then
            warnings &= VBWarning.GetRemarkText(symbol, VB6WarningID.PropertyValueNotEqual, 2, paramSymb.Name)
         End If
      Next
   End Sub

   ''' <summary>
   ''' Initializes a Function returning a Structure for VB6.
   ''' </summary>
   Private Function GenerateReturnValueInitialization(currSymbol As VBSymbol) As String
      ' The call is emitted on the function's NetName, which stands for the return value, so the
      ' returned structure is initialized before the body runs.
      If currSymbol.IsUDTRequiringInitialization(ProjectItem, False) Then
         Return OutputCode.FormatCode("§t' The returned structure requires initialization§n" &
                                      "§t§0.InitializeUDT()§n", currSymbol.NetName)
      End If
      Return ""
   End Function

   ''' <summary>
   ''' Adds well-known members required by the infrastructure.
   ''' </summary>
   ''' <returns>True if a member was added, else False.</returns>
   Private Function GenerateWellKnownMember(currSymbol As VBSymbol, ByRef text As String) As Boolean
      If TranslateHelpers.UseCSharp Then Return GenerateWellKnownMemberCS(currSymbol, text)

      ' The symbol name is split at the last underscore into interface and member. For example,
      ' "ObjectControl_Activate" gives pos 13, interfaceName "ObjectControl" and memberName
      ' "Activate". A name without an underscore is not a well-known member.
      Dim pos As Integer = currSymbol.Name.LastIndexOf("_"c)
      If pos < 0 Then Return False
      Dim interfaceName As String = currSymbol.Name.Remove(pos)
      Dim memberName As String = currSymbol.Name.Substring(pos + 1)

      If Not ProjectItem.ImplementedWellKnownInterfaces.ContainsKey(interfaceName) Then Return False

      ' ObjectControl members become overrides only in an MTS class and only when they take no
      ' parameters. An unknown member name returns False so the caller generates the ordinary
      ' declaration.
      If EqualStrings(interfaceName, "ObjectControl") AndAlso
         currSymbol.ParametersCount = 0 AndAlso ProjectItem.IsMtsClass Then
         Select Case memberName.ToLower()
            Case "activate"
               text = "Protected Overrides Sub Activate()"
            Case "deactivate"
               text = "Protected Overrides Sub Deactivate()"
            Case "canbepooled"
               text = "Protected Overrides Function CanBePooled() As Boolean"
            Case Else
               Return False
         End Select
      ElseIf EqualStrings(interfaceName, "IObjectConstruct") AndAlso EqualStrings(memberName, "Construct") AndAlso
             currSymbol.ParametersCount = 1 AndAlso ProjectItem.IsMtsClass Then
         ' The VB6 Construct method's single parameter is recreated as a local VB6ObjectConstruct,
         ' built from the COM+ construct string under the parameter's original NetName.
         text = OutputCode.FormatCode("Protected Overrides Sub Construct(ByVal comPlusConstructString As String)§n" &
                                      "§tDim §0 As New VB6ObjectConstruct(comPlusConstructString)§n",
                                      currSymbol.Symbols(0).NetName)
      End If
      ' Once the interface is found in ImplementedWellKnownInterfaces, the result is True, and
      ' text keeps whatever value the branches above assigned.
      Return True
   End Function

   ''' <summary>
   ''' Generates the Implements or Handles clause suffixed to a Sub or Function declaration.
   ''' </summary>
   ''' <param name="methodSymb">Symbol for the method or function.</param>
   ''' <param name="memberDeclaration">Member declaration (used for Enumerator members only).</param>
   ''' <returns>Implements or Handles clause or null.</returns>
   Private Function GenerateImplementsOrHandles(methodSymb As VBSymbol, memberDeclaration As String) As String
      ' Enumerator members implement IEnumerable.GetEnumerator. Any interface clause from
      ' GenerateImplementsText has its " Implements " turned into ", " so both targets share one
      ' clause, for example " Implements System.Collections.IEnumerable.GetEnumerator,
      ' MyClass.NewEnum".
      If methodSymb.TestModifiers(SymbolModifiers.Enumerator) Then
         Dim implText As String = GenerateImplementsText(methodSymb, memberDeclaration).Replace(" Implements ", ", ")
         Return " Implements System.Collections.IEnumerable.GetEnumerator" & implText
      End If

      Dim implMember As String = Nothing
      ' FindInterfaceName returns the interface and sets implMember through ByRef when the method
      ' name matches an implemented interface member.
      Dim interfaceName As String = ProjectItem.FindInterfaceName(methodSymb, implMember)

      If interfaceName IsNot Nothing Then
         ' Search the name of implemented interface
         Dim ifcSymb As VBSymbol = ProjectItem.FindSymbol(interfaceName, Nothing, True)

         interfaceName = ifcSymb.NetName
         ' Interfaces outside the project are referenced by full type name. For project
         ' interfaces, the first ImplementedInterfaces entry ending in "." plus the name supplies
         ' the namespace-qualified form.
         If Not ifcSymb.IsInProject(Project) Then
            interfaceName = ifcSymb.GetTypeFullName(Project)
         Else
            For Each namespaceName As String In ProjectItem.ImplementedInterfaces
               If namespaceName.EndsWith("." & interfaceName) Then
                  interfaceName = namespaceName
                  Exit For
               End If
            Next
         End If
         Return OutputCode.FormatCode(" Implements §0.§1", TranslateHelpers.RenameIfReserved(interfaceName), implMember)
      End If

      ' Search for WithEvents handlers
      Dim sourceName As String = ProjectItem.FindEventSourceName(methodSymb, implMember)

      If sourceName IsNot Nothing Then
         ' Search WithEvents variable
         Dim strText As String = ""
         Dim sourceSymb As VBSymbol = ProjectItem.WithEventsSymbols(sourceName)
         ' When no WithEvents variable matches, a source named after the item kind, for example
         ' Form_Load, refers to the item itself.
         If sourceSymb Is Nothing AndAlso EqualStrings(sourceName, ProjectItem.Kind.ToString) Then
            sourceSymb = ProjectItem.Symbol
         End If
         ' Without a resolvable event source, no clause is emitted.
         If sourceSymb Is Nothing Then
            If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
            Return strText
         End If
         If ProjectItem.IsForm Then
            ' Form events on the form itself use "Handles MyBase". Initialize and Terminate are
            ' excluded by CheckEventWithWarning, so they get no clause.
            If IsAnyOf(sourceName, ProjectItem.Kind.ToString) Then
               ' special syntax for form events
               If CheckEventWithWarning(ProjectItem.Symbol, implMember, "Initialize", "Terminate") Then
                  strText = OutputCode.FormatCode(" Handles MyBase.§0", implMember)
               End If
               Return strText
            End If
         End If
         ' User control events on the control itself follow the same MyBase pattern, with the
         ' property-bag events also excluded.
         If ProjectItem.RendersAsUserControl AndAlso EqualStrings(sourceName, ProjectItem.Kind.ToString) Then
            If CheckEventWithWarning(ProjectItem.Symbol, implMember, "Initialize", "Terminate",
                                     "InitProperties", "ReadProperties", "WriteProperties") Then
               ' special syntax for User Control events
               strText = OutputCode.FormatCode(" Handles MyBase.§0", implMember)
            End If
            Return strText

         ElseIf ProjectItem.Kind = ProjectItemKind.DataEnvironment AndAlso
            IsAnyOf(sourceName, "DataEnvironment") Then
            Return strText

         ElseIf sourceSymb.IsGdiFont Then
            AppendWarning(VB6WarningID.NoVB6ControlFontEvent, sourceName)
            Return strText
         End If

         ' generate standard Handles element
         Dim eventTypeSymb As VBSymbol = sourceSymb.EvalTypeSymbol(ProjectItem)
         ' Some library interfaces carry an annotation asking for the concrete "...Class" type.
         ' Their events are looked up on that type instead of on the interface.
         Dim typ As Type = TryCast(eventTypeSymb.Value, Type)
         If typ IsNot Nothing AndAlso typ.IsInterface Then
            Dim ifcAttr As VB6AnnotationAttribute = Functions.GetCustomAttribute(Of VB6AnnotationAttribute)(typ)
            If ifcAttr IsNot Nothing AndAlso ifcAttr.UseClassSuffix Then
               eventTypeSymb = ProjectItem.FindTypeSymbol(eventTypeSymb.FullName & "Class")
            End If
         End If
         ' A special rule may rename the event. In that case the clause is emitted without
         ' checking that the event exists on the type.
         Dim newEvent As String = SpecialRulesManager.RenameEvent(eventTypeSymb, methodSymb, implMember)
         ' Rename events for which implementation name and handled name differ
         If newEvent IsNot Nothing Then implMember = newEvent
         If newEvent IsNot Nothing OrElse CheckEventWithWarning(eventTypeSymb, implMember) Then
            ' A .NET type with a VB6ObjectAttribute maps VB6 event names through its
            ' TranslateEvents pair list, keeping the name when no pair matches. Types without a
            ' .NET type use the symbol's own translation.
            Dim objType As Type = ConvertTypeNameToNetType(eventTypeSymb.FullName)
            If objType IsNot Nothing Then
               Dim objAttr As VB6ObjectAttribute = Functions.GetCustomAttribute(Of VB6ObjectAttribute)(objType)
               If objAttr IsNot Nothing Then
                  implMember = ParseHelpers.FindNameInPairList(objAttr.TranslateEvents, implMember, False, implMember)
               End If
            Else
               implMember = eventTypeSymb.TranslateEvent(implMember)
            End If
            strText = OutputCode.FormatCode(" Handles §0.§1", sourceSymb.NetName, implMember)
         End If
         Return strText
      End If

      ' Methods that neither implement an interface nor handle an event may still belong to the
      ' class's generated interface.
      Return GenerateImplementsText(methodSymb, memberDeclaration)
   End Function

   ''' <summary>
   ''' Generates the text used to implement a member, including the declaration of the
   ''' implementing procedure in the generated interface.
   ''' </summary>
   ''' <param name="methodSymb">Implemented method.</param>
   ''' <param name="memberDeclaration">Original declaration of the implemented method (for
   ''' enumerator members only).</param>
   ''' <returns>Implements clause or null.</returns>
   Private Function GenerateImplementsText(methodSymb As VBSymbol, memberDeclaration As String) As String
      ' An interface member is produced only when a declaration is supplied, the project item
      ' generates an interface, and the method is Public. In every other case the result is the
      ' empty string.
      If memberDeclaration Is Nothing OrElse Not ProjectItem.GeneratesInterface OrElse
         methodSymb.Scope <> SymbolScope.Public Then Return ""
      ' A preceding Replace statement's text takes precedence, because the method symbol still
      ' carries the original signature.
      If LastReplaceStatementText IsNot Nothing Then
         ' Apply Replace statement to signature
         ' (method symbol still has original signature)
         memberDeclaration = LastReplaceStatementText
      End If
      ' Strip off the Public and Shadows modifiers
      memberDeclaration = Regex.Replace(memberDeclaration, "(?<=(Default|ReadOnly|WriteOnly)\b.+)?(Public\s+)?(Shadows\s+)?", "", RegexOptions.IgnoreCase)
      ' The declaration, prefixed by its DispId attribute, is written into InterfaceCode. The
      ' returned clause ties the class member to that interface member, which is named after the
      ' project item.
      OutputCode.AppendCode(InterfaceCode, "§t§0§n", GenerateDispIdAttribute(methodSymb, True) & memberDeclaration)
      ' The return value is generated as suffix to the member declaration
      Return OutputCode.FormatCode(" Implements §0.§1", TranslateHelpers.RenameIfReserved(ProjectItem.Name), methodSymb.Name)
   End Function

   ''' <summary>
   ''' Builds the statements that adapt Variant parameters at the start of a method body, and may
   ''' set MethodExitCode for ByRef Variant parameters.
   ''' </summary>
   Public Function GenerateFixOptionalParameter(methodSymb As VBSymbol) As String
      Dim strText As String = ""
      Dim optVariantWarnings As New List(Of String)
      Dim projectItem As VBProjectItem = methodSymb.GetProjectItem()
      Dim variantParamText As String = ""

      For Each paramSymb As VBSymbol In methodSymb.Parameters
         ' A Variant rendered as Object arrives under a "_Param" name and is copied into a local
         ' VB6Variant. For example, parameter v emits "Dim v As VB6Variant = CVar6(v_Param)".
         If paramSymb.IsVB6VariantRenderedAsObject Then
            Dim typeMark As String = IIf(paramSymb.IsArray(), "()", "")
            Dim tempParam As String = TranslateHelpers.DropSquareBrackets(paramSymb.NetName) & "_Param"
            strText &= OutputCode.FormatCode("§tDim §0§1 As VB6Variant = CVar6(§2)§n", paramSymb.NetName, typeMark, tempParam)
            ' ByRef parameters are collected as pairs such as "v_Param, v" for the
            ' AssignVariantParameters6 call kept in MethodExitCode.
            If Not paramSymb.RendersAsByVal() Then
               If variantParamText.Length > 0 Then variantParamText &= ", "
               variantParamText &= OutputCode.FormatCode("§0, §1", tempParam, paramSymb.NetName)
            End If
         ElseIf Not paramSymb.IsOptionalParameter AndAlso
                Not paramSymb.IsArray AndAlso paramSymb.IsVB6Variant Then
            ' A ByVal Variant that may hold an array is cloned, so changes to the inner array stay
            ' local to the method.
            If paramSymb.RendersAsByVal AndAlso
               paramSymb.GetOption("VariantContainsArray") Then
               strText &= OutputCode.FormatCode("§t§0 = §0.Clone()    ' Ensure that inner array is cloned §n", paramSymb.Name)
            End If
         End If
         ' An optional Variant whose inferred type is known not to be Variant is skipped. Only
         ' defaults of "", Empty or Null trigger the FixOptionalParameter6 call.
         If paramSymb.IsOptionalParameter AndAlso paramSymb.IsVariant Then
            ' If it can be done, determine if the parameter's type is Variant
            ' - Assume that all VB6 variants can be Empty
            If projectItem IsNot Nothing AndAlso
               paramSymb.EvalInferredTypeName(projectItem) <> "Variant" AndAlso
               Not paramSymb.IsVB6Variant() Then Continue For
            If paramSymb.Value IsNot Nothing AndAlso
               IsAnyOf(paramSymb.Value.ToString(), "", "Empty", "Null") Then
               optVariantWarnings.Add(paramSymb.NetName)
            End If
         End If
      Next

      ' Exit code is recorded only for methods, even though the local copies above are emitted for
      ' any symbol.
      If variantParamText.Length > 0 AndAlso methodSymb.IsMethod Then
         MethodExitCode = OutputCode.FormatCode("AssignVariantParameters6(§0)", variantParamText)
      End If

      If optVariantWarnings.Count > 0 Then
         strText &= VBWarning.GetRemarkText(methodSymb, VB6WarningID.VariantOptionalParameter, 1)
         strText &= OutputCode.FormatCode("§tFixOptionalParameter6(§0)§n", String.Join(", ", optVariantWarnings.ToArray()))
      End If
      Return strText
   End Function

   ''' <summary>
   ''' Generates the declaration for a delegate and a Dispatcher for Publisher events.
   ''' </summary>
   Public Function GenerateDelegateAndDispatcher(delegateName As String, eventParams As VBSymbolCollection) As String
      If TranslateHelpers.UseCSharp Then Return GenerateDelegateAndDispatcherCS(delegateName, eventParams)

      Dim eventParamsString As String = ""
      Dim eventArguments As String = ""
      Dim eventArgumentsDispathString As String
      Dim byRefParams As String = ""
      Dim paramList As String = ""
      Dim dispachCase As String = ""
      Dim delimiter As String = ""

      ' A single pass over the event parameters builds the delegate signature, the argument list,
      ' the Dispatch unpacking code and the ByRef write-back code.
      For i As Integer = 0 To eventParams.Count - 1
         Dim paramSymb As VBSymbol = eventParams(i)
         Dim paramName As String = paramSymb.NetName
         ' ConvertSymbol receives the current delimiter, and strParam is appended below without a
         ' separator of its own. The first parameter gets an empty delimiter and later ones get ",
         ' ".
         Dim strParam As String = ConvertSymbol(paramSymb, delimiter)

         eventArguments &= delimiter & paramName
         eventParamsString &= strParam
         delimiter = ", "

         ' Create the Case <index> statement
         Dim m As Match = Regex.Match(strParam, " As (?<type>[^,]+)")
         Dim paramType As String = m.Groups("type").Value
         eventArgumentsDispathString = OutputCode.FormatCode("_args(§0)", i)
         If paramType <> "Object" Then
            eventArgumentsDispathString = OutputCode.FormatCode("CType(§0, §1)", eventArgumentsDispathString, paramType)
         End If

         dispachCase &= OutputCode.FormatCode("§t§tDim §0 As §1 = §2§n", paramName, paramType, eventArgumentsDispathString)
         ' If the event takes a ByRef parameter, we must sync it with the VB6 method
         If Not paramSymb.TestModifiers(SymbolModifiers.ByVal) Then
            byRefParams &= OutputCode.FormatCode("§t§t§0 = §1§n", paramName, eventArgumentsDispathString)
            paramList &= OutputCode.FormatCode("§t§t_args(§0) = §1§n", i, paramName)
         End If
      Next

      Dim delegateDeclaration As New StringBuilder()
      OutputCode.AppendCode(delegateDeclaration, "§n§n#Region ""§0 delegate and dispatcher""§n§n", delegateName)
      OutputCode.AppendCode(delegateDeclaration, "Public Delegate Sub §0(§1)§n§n", delegateName, eventParamsString)

      ' Create the declaration of the dispatcher class
      OutputCode.AppendCode(delegateDeclaration, "Public Class §0§n§tInherits VB6EventDispatcherBase§n§n", delegateName.Replace("EventHandler", "EventDispatcher"))
      ' ArrayEventHandler carries a leading ByRef index for control array handlers. The comma is
      ' added only when the event has parameters.
      OutputCode.AppendCode(delegateDeclaration, "§tDelegate Sub ArrayEventHandler(ByRef _index As Short§0)§n§n", If(eventParamsString.Length > 0, ", " & eventParamsString, ""))
      ' ========== Dispatch method ==========
      OutputCode.AppendCode(delegateDeclaration, "§tPublic Overrides Sub Dispatch(ByVal _handler As [Delegate], ByVal _index As Short, ByVal ParamArray _args() As Object)§n")
      OutputCode.AppendCode(delegateDeclaration, dispachCase)
      ' A negative index selects the plain delegate. Any other index invokes the control array
      ' handler with the index first.
      OutputCode.AppendCode(delegateDeclaration, "§t§tIf _index < 0 Then§n")
      OutputCode.AppendCode(delegateDeclaration, "§t§t§tDirectCast(_handler, §0).Invoke(§1)§n§t§tElse§n", delegateName, eventArguments)
      OutputCode.AppendCode(delegateDeclaration, "§t§t§tDirectCast(_handler, ArrayEventHandler).Invoke(_index§0)§n§t§tEnd If§n", If(eventArguments.Length > 0, ", " & eventArguments, ""))
      OutputCode.AppendCode(delegateDeclaration, paramList)
      OutputCode.AppendCode(delegateDeclaration, "§tEnd Sub§n§n")
      ' ========== EventHandler method ==========
      OutputCode.AppendCode(delegateDeclaration, "§tPublic Sub EventHandler(§0)§n", eventParamsString)
      ' The parameters are boxed into _args so the interceptor can dispatch them generically.
      ' byRefParams then copies back values that handlers may have changed.
      OutputCode.AppendCode(delegateDeclaration, "§t§tDim _args() As Object = { §0 }§n", eventArguments)
      OutputCode.AppendCode(delegateDeclaration, "§t§tInterceptor.DispatchEvent(_args)§n")
      OutputCode.AppendCode(delegateDeclaration, byRefParams)
      OutputCode.AppendCode(delegateDeclaration, "§tEnd Sub§n§n")
      ' ========== Raise method ==========
      OutputCode.AppendCode(delegateDeclaration, "§tPublic Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String§0)§n", If(eventParamsString.Length > 0, ", " & eventParamsString, ""))
      OutputCode.AppendCode(delegateDeclaration, "§t§tDim _args() As Object = { §0 }§n", eventArguments)
      OutputCode.AppendCode(delegateDeclaration, "§t§tVB6Utils.DispatchEvent(sender, eventName, _args)§n")
      OutputCode.AppendCode(delegateDeclaration, byRefParams)
      OutputCode.AppendCode(delegateDeclaration, "§tEnd Sub§n§n")
      OutputCode.AppendCode(delegateDeclaration, "End Class§n§n#End Region§n")
      Return delegateDeclaration.ToString()
   End Function

   ''' <summary>
   ''' Emits a warning in case of conflict with the event of the base class.
   ''' Returns True if the event is found in the parent class.
   ''' </summary>
   Private Function CheckEventWithWarning(typeSymb As VBSymbol, rightName As String, ParamArray invalidEvents() As String) As Boolean
      ' A lookup by name may return a non-event member with the same name, such as a property. In
      ' that case the symbols are scanned for an Event of that name.
      Dim eventSymbol As VBSymbol = typeSymb.Symbols(rightName)
      Dim warningId As VB6WarningID
      If eventSymbol IsNot Nothing AndAlso eventSymbol.Kind <> SymbolKind.Event Then
         eventSymbol = Nothing
         For Each currSymb As VBSymbol In typeSymb.Symbols
            If currSymb.Name = rightName AndAlso currSymb.Kind = SymbolKind.Event Then
               eventSymbol = currSymb
               Exit For
            End If
         Next
      End If
      ' Missing events and names in invalidEvents report False, so callers emit no clause and no
      ' warning.
      If eventSymbol Is Nothing OrElse IsAnyOf(rightName, invalidEvents) Then
         ' Symbol is not found or is one of the excluded events: exit
         Return False
      End If
      ' Any warning registered for the event symbol is surfaced at the current position before
      ' True is returned.
      If Project.SymbolWithWarnings.TryGetValue(eventSymbol, warningId) Then
         AppendWarning(warningId)
      End If
      Return True
   End Function

   ''' <summary>
   ''' statIndex is passed ByRef so ConvertStatementCore can advance past statements it consumes.
   ''' </summary>
   Private Sub ConvertStatement(statements As List(Of VBStatement), ByRef statIndex As Integer)
      Try
         ConvertStatementCore(statements, statIndex)
      Catch e As UserCanceledException
         Throw e
      Catch ex As Exception
         ' Any other failure leaves a remark and then the statement's original code text with its
         ' delimiter, so output continues and the unconverted source stays visible.
         If VB6SpecialMethods.ConditionalBreak(2) Then Debugger.Break()
         Dim currSymbol As VBSymbol = ProjectItem.PeekSymbol()
         EmitCode(VBWarning.GetRemarkText(currSymbol, VB6WarningID.ElementNotFoundLabel, 0))
         Dim statement As VBStatement = statements(statIndex)
         EmitCode("§0§1", statement.CodeText, statement.Delimiter)
      End Try
   End Sub

End Class
