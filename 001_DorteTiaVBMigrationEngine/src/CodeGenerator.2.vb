Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Partial Public Class CodeGenerator
    ''' <summary>
    ''' Name of the local variable that generated function bodies declare to hold their result.
    ''' </summary>
    Friend Const ReturnVariableName As String = "_retValue"

    ''' <summary>
    ''' When not Nothing, GenerateImplementsTextCS builds the interface member from this text
    ''' instead of the declaration it receives.
    ''' </summary>
    Friend LastReplaceStatementText As String

#Region "General utility code"

#Region "C# code generation - partial class"

#Region "C# language specific code"

#Region "C# attributes"

    Private Function GenerateCustomAttributesCS(ByVal symbol As VBSymbol, Optional ByVal sameLine As Boolean = False) As String
        Dim result = New StringBuilder

        For Each pragma As VBPragma In symbol.Pragmas
            If pragma.Name <> "addattribute" Then Continue For

            Dim attribute = pragma.Text
            If Not attribute.StartsWith("[") Then attribute = "[" & attribute
            If Not attribute.EndsWith("]") Then attribute &= "]"
            result.Append(attribute)

            If sameLine Then
                Continue For
            Else
                result.AppendLine()
            End If
        Next

        Return result.ToString()
    End Function

#End Region

#Region "C# members"

    ''' <summary>
    ''' Checks run in a fixed order: a UDT that needs initialization, then a symbol whose evaluated
    ''' type is a Type, then an array, then the symbol's own default value. The array case keeps
    ''' "null" and adds brackets to the type name only when it does not already end in "]".
    ''' </summary>
    Private Function GenerateReturnVariableCS(ByVal currSymbol As VBSymbol, ByVal retTypeName As String) As String
        Dim template As String = "§t§0 §1 = §2;§n"
        Dim defaultValue As String = "null"

        If currSymbol.IsUDTRequiringInitialization(ProjectItem, False) Then
            template = "§t// The returned structure requires initialization§n§t§0 §1 = new §0(true);§n"
        ElseIf currSymbol.EvalTypeSymbol(ProjectItem).Kind = SymbolKind.Type Then
            template = "§t§0 §1 = new §0();§n"
        ElseIf currSymbol.IsArray() AndAlso Not retTypeName.TrimEnd().EndsWith("]") Then
            ' Adds rank minus one commas, so rank 2 gives "[,]" and rank 1 gives "[]". Math.Max
            ' keeps the comma count from going negative when the rank is 0.
            retTypeName &= OutputCode.FormatCode("[§0]", New String(","c, Math.Max(currSymbol.ArrayRank() - 1, 0)))
        Else
            defaultValue = currSymbol.GetDefaultValueCS("", False, Converter)
        End If

        Return OutputCode.FormatCode(template, retTypeName.Trim(), ReturnVariableName, defaultValue)
    End Function

    ''' <summary>
    ''' Splits the name at its last underscore, so "ObjectControl_Activate" gives the interface
    ''' "ObjectControl" and the member "Activate". Returns True only when it has written a
    ''' replacement header into text.
    ''' </summary>
    Private Function GenerateWellKnownMemberCS(ByVal currSymbol As VBSymbol, ByRef text As String) As Boolean
        Dim index As Integer = currSymbol.Name.LastIndexOf("_"c)
        If index < 0 Then Return False

        Dim itfName As String = currSymbol.Name.Remove(index)
        Dim memberName As String = currSymbol.Name.Substring(index + 1)

        If ProjectItem.ImplementedWellKnownInterfaces.ContainsKey(itfName) Then
            ' Needs a parameterless member of an MTS class. The member name is lowercased first,
            ' so its case does not matter.
            If Functions.EqualStrings(itfName, "ObjectControl") AndAlso currSymbol.ParametersCount = 0 AndAlso ProjectItem.IsMtsClass Then
                Select Case memberName.ToLower()
                    Case "activate"
                        text = "protected override void Activate()"
                    Case "deactivate"
                        text = "protected override void Deactivate()"
                    Case "canbepooled"
                        text = "protected override bool CanBePooled()"
                    Case Else
                        Return False
                End Select
            ElseIf Functions.EqualStrings(itfName, "IObjectConstruct") AndAlso Functions.EqualStrings(memberName, "Construct") AndAlso _
                currSymbol.ParametersCount = 1 AndAlso ProjectItem.IsMtsClass Then
                ' Writes more than a header: it also opens the body and declares a local named
                ' after the VB parameter, built from the COM+ construct string.
                text = OutputCode.FormatCode("protected override void Construct(string comPlusConstructString)§n{§n§tVB6ObjectConstruct §0 = new VB6ObjectConstruct(comPlusConstructString);§n", currSymbol.Symbols(0).NetName)
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return True
    End Function

#End Region

#Region "C# events"

    ''' <summary>
    ''' Enumerator members are returned unchanged. An interface event such as "public void
    ''' Itf_Click(int x)" is split by the regex into type "void", name "Click" and parameters "(int
    ''' x)". The explicit option gives "void Itf.Click(int x)"; otherwise it gives "public void
    ''' Click(int x)", with the name renamed if reserved.
    ''' </summary>
    Private Function AdjustMemberDeclarationCS(ByVal methodSymb As VBSymbol, ByVal memberDeclaration As String) As String
        If methodSymb.TestModifiers(SymbolModifiers.Enumerator) Then Return memberDeclaration

        ' Check whether it is an interface event
        Dim eventName As String = Nothing
        Dim eventSourceName As String = ProjectItem.FindInterfaceName(methodSymb, eventName)
        Dim eventDecl As String
        Dim eventMatch As Match

        If eventSourceName IsNot Nothing Then

            Dim itfSymb = ProjectItem.FindSymbol(eventSourceName, Nothing, True, Nothing, "")
            ' An interface outside the project is named by its full type name. For one inside the
            ' project, the first implemented interface whose name ends with "." plus the NetName
            ' is used.
            eventSourceName = itfSymb.NetName

            If Not itfSymb.IsInProject(Project) Then
                eventSourceName = itfSymb.GetTypeFullName(Project)
            Else
                For Each itfName As String In ProjectItem.ImplementedInterfaces
                    If itfName.EndsWith("." & eventSourceName) Then
                        eventSourceName = itfName
                        Exit For
                    End If
                Next
            End If

            eventMatch = Regex.Match(memberDeclaration, "^\s*(?<scope>private|public)\s+(?<type>\S+)\s+(?<itf>\w+)_(?<name>\w+)(?<pars>.*)$")

            Dim argumentTypes As String = eventMatch.Groups("pars").Value
            Dim returnTypeName As String = eventMatch.Groups("type").Value
            ' If no source name was resolved, the interface prefix captured from the declaration
            ' is used.
            If String.IsNullOrEmpty(eventSourceName) Then eventSourceName = eventMatch.Groups("itf").Value
            eventName = eventMatch.Groups("name").Value

            If methodSymb.GetCSharpOption("ExplicitInterfaceImplementation") Then
                eventDecl = OutputCode.FormatCode("§0 §1.§2§3", returnTypeName, eventSourceName, eventName, argumentTypes)
            Else
                eventDecl = OutputCode.FormatCode("public §0 §1§2", returnTypeName, TranslateHelpers.RenameIfReserved(eventName, False), argumentTypes)
            End If

            Return eventDecl
        End If

        ProjectItem.FindEventSourceName(methodSymb, eventName, False)

        ' Called for its side effect of adding the member to InterfaceCode; the declaration
        ' returned below is the one passed in.
        GenerateImplementsTextCS(methodSymb, memberDeclaration)

        ' Common method or property member
        Return memberDeclaration
    End Function

    ''' <summary>
    ''' Does nothing unless the declaration is present, the project item generates an interface and
    ''' the member is public. The text goes to InterfaceCode, not to the caller.
    ''' </summary>
    Private Function GenerateImplementsTextCS(ByVal methodSymb As VBSymbol, ByVal memberDeclaration As String) As String
        If memberDeclaration Is Nothing OrElse Not ProjectItem.GeneratesInterface() OrElse methodSymb.Scope <> SymbolScope.Public Then Return ""

        If LastReplaceStatementText IsNot Nothing Then
            memberDeclaration = LastReplaceStatementText
        End If

        ' we only need the part following the modifiers: return type (optional), name and parameters
        memberDeclaration = Regex.Replace(memberDeclaration, "^(public\s+)?(new\s+)?", "")

        ' Methods end with ";". A property needing get/set methods emits nothing. A public Let or
        ' Set gives "{set; }", or "{get; set;}" when Get is also public. Any other property gives
        ' "{get; }".
        If methodSymb.Kind <> SymbolKind.Property Then
            memberDeclaration &= ";"
        Else
            Dim propData = ProjectItem.Properties(methodSymb.Name)

            If propData.RequiresGetSetMethods Then
                memberDeclaration = ""
            ElseIf (propData.LetSymbol IsNot Nothing AndAlso propData.LetSymbol.Scope = SymbolScope.Public) OrElse _
                  (propData.SetSymbol IsNot Nothing AndAlso propData.SetSymbol.Scope = SymbolScope.Public) Then
                If Not (propData.GetSymbol IsNot Nothing AndAlso propData.GetSymbol.Scope = SymbolScope.Public) Then
                    memberDeclaration &= " {set; }"
                Else
                    memberDeclaration &= " {get; set;}"
                End If
            Else
                memberDeclaration &= " {get; }"
            End If
        End If

        ' Each interface member line is prefixed with the symbol's DispId attribute.
        If memberDeclaration.Length > 0 Then OutputCode.AppendCode(InterfaceCode, "§t§0§1§n", GenerateDispIdAttribute(methodSymb, True), memberDeclaration)

        Return Nothing
    End Function

#End Region

#Region "C# delegates and dispatchers"

    ''' <summary>
    ''' Returns an empty string when the block was already emitted or the project has no event
    ''' delegates. Otherwise it sets the flag so later calls return nothing.
    ''' </summary>
    Friend Function GenerateGlobalDelegatesCS() As String

        If Project.GlobalDelegatesEmitted Then Return ""

        If Project.EventDelegates.Count = 0 Then
            Return ""
        End If
        Dim result As New StringBuilder

        OutputCode.AppendCode(result, "§n#region Project-level delegate classes§n§n")
        For Each item In Project.EventDelegates
            Dim modifier As String = "public"

            ' The delegate becomes internal as soon as one event parameter has a type symbol that
            ' is neither external nor public; otherwise it stays public.
            For Each eventSymbol In item.Value
                Dim typeSymbol = eventSymbol.TypeSymbol
                If typeSymbol Is Nothing OrElse typeSymbol.IsExternal OrElse typeSymbol.IsPublic Then Continue For
                modifier = "internal"
                Exit For
            Next

            OutputCode.AppendCode(result, "§0 delegate void §1(§2);§n", modifier, item.Key, ConvertSymbolList(item.Value, ""))
        Next
        OutputCode.AppendCode(result, "§n#endregion§n§n")

        Project.GlobalDelegatesEmitted = True

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Loops over the event parameters once and builds parallel text lists. paramList holds the
    ''' plain names, paramNames the names with "ref" for by-reference parameters, paramDefs the
    ''' typed declarations, paramCasts the locals unpacked from _args, and paramCopies and
    ''' paramReturns the copy-back statements.
    ''' </summary>
    Public Overridable Function GenerateDelegateAndDispatcherCS(ByVal delegateName As String, ByVal eventParams As VBSymbolCollection) As String
        Dim paramList As String = ""
        Dim paramNames As String = ""
        Dim paramDefs As String = ""
        Dim paramCasts As String = ""
        Dim paramReturns As String = ""
        Dim paramCopies As String = ""
        Dim sep As String = ""

        For i As Integer = 0 To eventParams.Count - 1
            Dim symbol = eventParams(i)
            Dim paramName = symbol.NetName
            Dim paramType As String = ConvertSymbolCS(symbol, sep, False)
            ' True when the ByVal modifier is absent, which means the parameter is by reference
            ' and gets "ref" and copy-back code.
            Dim [byVal] As Boolean = Not symbol.TestModifiers(SymbolModifiers.ByVal)

            paramList &= sep & paramName
            paramNames &= sep & If([byVal], "ref ", "") & paramName
            paramDefs &= paramType
            sep = ", "

            ' Takes the last two tokens of the converted declaration, so "ref int x" gives type
            ' "int" and name "x". Object parameters are read from _args without a cast.
            Dim argNameType = Regex.Match(paramType, "(?<type>\S+)\s+(?<name>\S+)$")
            paramName = argNameType.Groups("name").Value
            Dim paramTypeName = argNameType.Groups("type").Value.Trim()
            Dim argRef As String = OutputCode.FormatCode("_args[§0]", i)
            If Not Functions.IsAnyOf(paramTypeName, "Object") Then
                argRef = OutputCode.FormatCode("(§1) §0", argRef, paramTypeName)
            End If
            paramCasts &= OutputCode.FormatCode("§t§t§1 §0 = §2;§n", paramName, paramTypeName, argRef)

            ' Only by-reference parameters copy values in both directions. Dispatch writes the
            ' changed locals back into _args, and EventHandler and Raise read them back into their
            ' parameters.
            If [byVal] Then
                paramCopies &= OutputCode.FormatCode("§t§t§0 = §1;§n", paramName, argRef)
                paramReturns &= OutputCode.FormatCode("§t§t_args[§0] = §1;§n", i, paramName)
            End If
        Next

        Dim newText As New StringBuilder

        OutputCode.AppendCode(newText, "§n§n#region §0 delegate and dispatcher§n§n", delegateName)
        OutputCode.AppendCode(newText, "public delegate void §0(§1);§n§n", delegateName, paramDefs)
        ' The dispatcher class name is the delegate name with "EventHandler" replaced by
        ' "EventDispatcher".
        OutputCode.AppendCode(newText, "public class §0 : VB6EventDispatcherBase§n{§n§n",
                              delegateName.Replace("EventHandler", "EventDispatcher"))
        ' The array handler signature puts a ref short index before the event parameters. Dispatch
        ' uses it whenever _index is 0 or more, and uses the plain delegate otherwise.
        OutputCode.AppendCode(newText, "§tdelegate void ArrayEventHandler(ref short _index§0);§n§n", If(paramDefs.Length > 0, ", " & paramDefs, ""))

        OutputCode.AppendCode(newText, "§tpublic override void Dispatch(Delegate _handler, short _index, params object[] _args)§n§t{§n")

        OutputCode.AppendCode(newText, paramCasts)
        OutputCode.AppendCode(newText, "§t§tif (_index < 0)§n")
        OutputCode.AppendCode(newText, "§t§t§t((§0)_handler).Invoke(§1);§n§t§telse§n", delegateName, paramNames)
        OutputCode.AppendCode(newText, "§t§t§t((ArrayEventHandler)_handler).Invoke(ref _index§0);§n§n", If(paramNames.Length > 0, ", " & paramNames, ""))
        OutputCode.AppendCode(newText, paramReturns)
        OutputCode.AppendCode(newText, "§t}§n§n")

        OutputCode.AppendCode(newText, "§tpublic void EventHandler(§0)§n§t{§n", paramDefs)
        ' Packs the arguments into an array for the interceptor, then copies by-reference values
        ' back after dispatch so callers see any handler changes.
        OutputCode.AppendCode(newText, "§t§tobject[] _args = { §0 };§n", paramList)
        OutputCode.AppendCode(newText, "§t§tInterceptor.DispatchEvent(_args);§n")
        OutputCode.AppendCode(newText, paramCopies)
        OutputCode.AppendCode(newText, "§t}§n§n")

        ' The static Raise packs the same array but routes it through VB6Utils.DispatchEvent with
        ' the sender and the event name.
        OutputCode.AppendCode(newText, "§tpublic static void Raise(IVB6Component sender, string eventName§0)§n§t{§n", If(paramDefs.Length > 0, ", " & paramDefs, ""))
        OutputCode.AppendCode(newText, "§t§tobject[] _args = { §0 };§n", paramList)
        OutputCode.AppendCode(newText, "§t§tVB6Utils.DispatchEvent(sender, eventName, _args);§n")
        OutputCode.AppendCode(newText, paramCopies)
        OutputCode.AppendCode(newText, "§t}§n§n")

        OutputCode.AppendCode(newText, "}§n§n#endregion§n")

        Return newText.ToString()
    End Function

#End Region

#End Region

#End Region

#End Region

End Class
