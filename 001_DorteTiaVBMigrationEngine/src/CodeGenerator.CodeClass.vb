Imports System.Text
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Events

Partial Public Class CodeGenerator

    ' name used for With variables.
    ' To make sure the name is valid across different languages,
    ' the following characters must be valide in every language: A-Z, a-z, $, _, and 0-9 (not as the first char)
    Friend Const WithVariableName As String = "_withVar§0"

    ' sometimes temporary variables are required to make VB6 statements work in .NET
    Friend Const TemporaryVariableName As String = "_tempVar§0"

    ' used in Select Case on LHS
    Friend Const SwitchVariableName As String = "_switchVar§0"

    ' code dom does not support option settings -->
    Friend OptionCompareText As Boolean    ' since this option has no casing differences in VB and .NET, we can simply drop it
    ''' <summary>
    ''' This is set in GenerateFileHeaderCS as the negation of ProjectItem.OptionExplicit.
    ''' </summary>
    Friend OptionExplicitOff As Boolean
    Public Const OptionAutoDispose As Boolean = False
    Public Const OptionAutoNew As Boolean = False
    Public Const OptionArrayBounds As String = "VB6array"   ' "VB6array" = array starting at index 1 if not redimmed as scalar; "dotnetarray" = array starting at index 0
    Public Const OptionConvertDateType As Boolean = False
    Public Const OptionLogicalOps As Boolean = False

    ' > 0: indexed With blocks required
    ' 0: currently no indexed With blocks required

    ' holds index of current SwitchVariableName

    ' true if we currently wait for the first Case statement (set to true when a Select Case statement is entered)
    ' -> all the with-variable definitions are inserted here instead of in the inital code

    ' used to translate Select Case inside With statements

    ' private symbols created from Private Const statements

    ' .NET names for the compilation constants

    ' counter for DefineExpr directives

    ' stack to remember the loops currently being generated (to convert 'exit do', 'exit for' etc. to 'break')

    ' number of exit statements for the current loop
    Private ExitLoopCount As Integer

    ' if true, then we can never use 'return' when revebrsing On Error GoTo

    ' if true, then On Error GoTo [-]1 is converted to On Error GoTo ||, to mark the error handle for conversion to lamdas 

    ' within an IgnoreError block, we must convert ErrNumber = 0 to ErrNumber = Errno.Ignore; in all other places it must be ErrNumer = 0

    ' contains names of members which must be excluded from V1-compatibility checks

    ' recognize a minus sign with a single value afterwards (interpreted as a single number)
    Private Shared reMinusValue As New Regex("\b-\s*(?<val>\d+)$")

    ' contains mappings to delegate methods if a handles clause is removed from a method

    ' helper counters

    ' summary of all variables, to avoid name conflicts

    ' holds potential code warnings to be written out at the end of the output

    ' true if current class has a Class_Initialize() method

    ' save the last statement text (e.g. QBColor(), CVErr())

    ' true if we are rendering the first statement following a Stop, Return, or Exit XXX statement in the current scope
    Protected UnreachableCodeStackDepth As Integer

    ''' <summary>
    ''' Elseif, else, case, case else and finally appear in both this list and the decrement
    ''' list, because each one closes the previous block and opens a new one at the same level.
    ''' </summary>
    Protected Shared IncrementIndentKeywords As String() = {
        "enum", "type", "sub", "function", "property get", "property let", "property set",
        "if", "elseif", "else", "select case", "case", "case else", "with",
        "for", "for each", "do", "do while", "do until", "while", "try", "finally"
    }

    Protected Shared DecrementIndentKeywords As String() = {
        "end enum", "end type", "end sub", "end function", "end property",
        "elseif", "else", "end if", "end select", "case", "case else",
        "end with", "next", "loop", "loop while", "loop until",
        "wend", "finally", "end try"
    }

    ''' <summary>
    ''' Every entry here is also a block end in the decrement list, so a blank line follows only
    ''' closed declarations, never statement blocks.
    ''' </summary>
    Protected Shared AppendBlankLineKeywords As String() = {
        "end enum", "end type", "end sub", "end function", "end property"
    }

#Region "File and block containers"

#Region "Standard VB files (cls, bas, frm)"

    ''' <summary>
    ''' The order is fixed: warnings and define directives first, then BeforeCode outside the
    ''' namespace, then using lines, then the namespace opening brace. That brace is not closed
    ''' in this method.
    ''' </summary>
    Private Sub GenerateFileHeaderCS()

        ' render warnings in header
        EmitCode(Project.GetGlobalWarnings())

        ' render collected define directives (these also contain warnings)
        GenerateDefineDirectivesCS()

        ' re-create option statements

        ' Note: VB6-option->VB7-element mappings carried out in CodeCreator
        ' [Indexing] option base -> CodeCreator

        ' [Text comparison] option compare text/binary -> must be inserted manually
        OptionCompareText = ProjectItem.OptionCompare IsNot Nothing AndAlso ProjectItem.OptionCompare.ToLower().Contains("text")

        ' [Variable declaration] option explicit -> is ON by default
        OptionExplicitOff = (Not ProjectItem.OptionExplicit)

        ' [Can be interpreted in a different way] option strict on -> VB7-only
        ' [Framework version] option compatible -> VB7-only

        ' BeforeCode pragmas: put these outside the namespace
        EmitCode(ProjectItem.BeforeCode)
        ' The separating blank line is written only when BeforeCode has content, so an empty
        ' value adds nothing.
        If ProjectItem.BeforeCode.Length > 0 Then EmitCode("§n")

        ' import namespaces

        ' import all namespaces used in this project item
        Dim namespacesToImport As String() = {
            "System",
            "System.Collections",
            "System.Collections.Generic",
            "System.Diagnostics",
            "System.Windows.Forms",
            "System.Drawing",   ' if we generate a form (to manally add Imports code)
            "System.Runtime.InteropServices",
            "Microsoft.VisualBasic",   ' if InputBox(), MsgBox() or other VBA functions are used
            "DorteTia.VB6Library"
        }
        ' An existing entry keeps its position and value, so a namespace the item already
        ' imports is not re-added or reordered.
        For Each ns As String In namespacesToImport
            ' is this namespace already imported, e.g. by the user?
            If Not ProjectItem.ImportedNamespaces.ContainsKey(ns) Then
                ProjectItem.ImportedNamespaces.Add(ns, True)
            End If
        Next

        ' now import all project-level (auto-)imports (emit all but the ones we already have emitted before)
        For Each namespaceImport As KeyValuePair(Of String, Boolean) In Project.ImportedNamespaces
            Dim ns As String = namespaceImport.Key
            If Not ProjectItem.ImportedNamespaces.ContainsKey(ns) Then
                ' Project-level entries keep their own flag value, while the defaults above
                ' are added with True. Entries already in the item win, so no namespace
                ' appears twice.
                ProjectItem.ImportedNamespaces.Add(ns, namespaceImport.Value)
            End If
        Next

        ' additionally, import the root namespace of all converted imported projects
        For Each refAssembly As System.Reflection.Assembly In Project.ReferencedAssemblies
            ' Only referenced assemblies marked with VB6SupportLibraryAttribute contribute a
            ' namespace. A missing attribute or an empty root namespace adds nothing.
            Dim attr As VB6SupportLibraryAttribute = Functions.GetCustomAttribute(Of VB6SupportLibraryAttribute)(refAssembly)
            If attr IsNot Nothing AndAlso Not String.IsNullOrEmpty(attr.RootNamespace) AndAlso Not ProjectItem.ImportedNamespaces.ContainsKey(attr.RootNamespace) Then
                ProjectItem.ImportedNamespaces.Add(attr.RootNamespace, True)
            End If
        Next

        ' automaticall import the System.EnterpriseServices namespace for public MTA classes
        ' (in order to make RegistrationHelper.Register/UnregisterAssembly() available)
        If Project.IsComPlusApplication AndAlso ProjectItem.Symbol.IsClass() AndAlso ProjectItem.Symbol.IsPublic() AndAlso Not ProjectItem.ImportedNamespaces.ContainsKey("System.EnterpriseServices") Then
            ' All four conditions must hold. Other classes, and projects that are not COM+
            ' applications, do not get this import.
            ProjectItem.ImportedNamespaces.Add("System.EnterpriseServices", True)
        End If

        ' This must run after every addition above, because only keys present at this point
        ' become using lines. The Boolean value is not consulted here, so every key is
        ' emitted.
        For Each namespaceImport As KeyValuePair(Of String, Boolean) In ProjectItem.ImportedNamespaces
            EmitCode("using §0;§n", namespaceImport.Key)
        Next

        ' test how the declaration line must look like
        If ProjectItem.UsesVB6LibraryDelegates OrElse ProjectItem.GenerateEventDispatchers() Then
            ' This namespace is written straight to output and is not added to
            ' ImportedNamespaces.
            EmitCode("using §0;§n", GetType(VB6EventHandler).Namespace)
        End If

        ' begin namespace
        EmitCode("§nnamespace §0§n{§n§n", Project.NetName)

        ' generate global delegate objects
        EmitCode(GenerateGlobalDelegatesCS())
    End Sub

    ''' <summary>
    ''' ClassCodeIndex is taken before any attribute or the class line is written, so code later
    ''' inserted at that index lands ahead of them. The opening brace and the indent increase
    ''' made here are not closed in this method.
    ''' </summary>
    Private Sub GenerateClassHeaderCS()
        Dim ownerSymbol As VBSymbol = ProjectItem.Symbol

        Dim isPublic As Boolean = ProjectItem.IsPublicClass
        Dim className As String = ProjectItem.GetNetClassName()

        ' for property page and user document, generate a Remark code as well
        If ProjectItem.Kind = ProjectItemKind.PropertyPage Then
            EmitCode(VBWarning.GetRemarkText(ownerSymbol, VB6WarningID.PropertyPage, 0))
        ElseIf ProjectItem.Kind = ProjectItemKind.UserDocument Then
            EmitCode(VBWarning.GetRemarkText(ownerSymbol, VB6WarningID.UserDocument, 0))
        End If

        ' class codeBuilder contains variables, delegates and events => leave class code unencapsulated           
        ClassCodeIndex = CodeBuilder.Length

        ' now generate the class properties

        Dim isObjectControlClass As Boolean = False
        ' Both the bare and the COMSVCSLib-qualified names count. The first match ends the
        ' search.
        For Each iface As String In ProjectItem.ImplementedInterfaces
            If Functions.IsAnyOf(iface, "ObjectControl", "COMSVCSLib.ObjectControl") Then
                ' codebuilder is a class with ObjectControl
                isObjectControlClass = True
                Exit For
            End If
        Next
        ' The obsolete-interface warning is written only for MTS classes that also implement
        ' ObjectControl.
        If ProjectItem.IsMtsClass Then
            If isObjectControlClass Then
                ' report obsolete IObjectControl interface
                EmitCode(VBWarning.GetRemarkText(ownerSymbol, VB6WarningID.ObjectControl, 0))
            End If
        End If

        ' generate doc comments and tool attributes
        EmitCode(GenerateDescriptionTextCS(""))

        If isPublic Then
            ' The ProgId is "<project>.<item>", for example "Proj.Cls". SimplifyNamespace's
            ' result is placed directly in front of the attribute name.
            EmitCode("[§0ProgId(""§1.§2"")] §n", SimplifyNamespace("System.Runtime.InteropServices"), Project.Name, ProjectItem.Name)

            ' introduce [ComCompatibleVersion(x.y.z.w)] and [ComVisible(true)]
            EmitCode(GenerateComCompatibilityAttributeCS(ownerSymbol, ProjectItem.GeneratesInterface(), False))
        End If

        ' Removing 9 characters takes the "Attribute" suffix off the type name, so
        ' "VB6AnnotationAttribute" becomes "VB6Annotation" inside the brackets.
        If isPublic AndAlso ownerSymbol.IsGlobalClass() Then
            ' generate Global modifier
            EmitCode("[§0(GlobalClass=true)] §n", Functions.DeleteFromEnd(GetType(VB6AnnotationAttribute).Name, 9))
        End If

        If ProjectItem.IsMtsClass Then
            ' generate transaction mode
            EmitCode("[Transaction(TransactionOption.§0)] §n", ProjectItem.MtsTransactionMode)

            ' MTS classCodeBuilder has the ObjectPooling attribute
            If isObjectControlClass Then
                ' the "enabled" flag is omitted in the VB legacy implementation -> set false always
                EmitCode("[ObjectPooling(Enabled=false)] §n")
            End If
        End If

        If ProjectItem.Component.IsPersistable Then
            EmitCode("[Serializable] §n")
        End If

        If isPublic Then
            ' generate VB6Object attribute
            Dim ignoreMembers As String = ownerSymbol.GetTextPragma("ignoremembers", "")
            If ignoreMembers.Length > 0 Then
                ignoreMembers = ", IgnoreMembers=""" & ignoreMembers & """"
            End If

            ' update property override lists if user controls are rendered as UserControl
            Dim overriddenProperties As String = ownerSymbol.GetTextPragma("translateproperties", "")
            Dim translatedEvents As String = ownerSymbol.GetTextPragma("translateevents", "")

            ' either we get correct properties or we generate property wrappers (where we add these overrides manually)
            If ProjectItem.RendersAsUserControl() Then
                ' translate some VB6 Properties to .NET properties
                If ownerSymbol.Symbols("Locked") IsNot Nothing Then
                    overriddenProperties &= ",Locked=Locked6"
                End If
                If ownerSymbol.Symbols("Size") IsNot Nothing Then
                    overriddenProperties &= ",Size=Size6"
                End If
            End If

            If overriddenProperties.Length > 0 Then
                If overriddenProperties.StartsWith(",") Then
                    overriddenProperties = overriddenProperties.Substring(1)
                End If
                overriddenProperties = ", TranslateProperties=""" & overriddenProperties & """"
            End If
            If translatedEvents.Length > 0 Then
                If translatedEvents.StartsWith(",") Then
                    translatedEvents = translatedEvents.Substring(1)
                End If
                translatedEvents = ", TranslateEvents=""" & translatedEvents & """"
            End If

            Dim annotationAttributeName As String = "VB6Object"
            ' The result looks like [VB6Object("Proj.Cls", IgnoreMembers="x")], with each
            ' optional fragment either empty or starting with ", ". Brackets are dropped from
            ' the class name before it is quoted.
            EmitCode("[§0(""§1.§2""§3§4§5)] §n", annotationAttributeName, Project.Name,
                TranslateHelpers.DropSquareBrackets(className), ignoreMembers, overriddenProperties, translatedEvents)
        End If

        If ProjectItem.RendersAsUserControl() Then
            EmitCode("[§0ToolboxItem(true)] §n", SimplifyNamespace("System.ComponentModel"))
        End If

        ' The interface goes into InterfaceCode, not CodeBuilder. Its opening brace is not
        ' closed here.
        If ProjectItem.GeneratesInterface() Then
            If isPublic Then
                OutputCode.AppendCode(InterfaceCode, GenerateVB6ObjectAttr(ownerSymbol))

                ' introduce [ComCompatibleVersion(x.y.z.w)] and [ComVisible(true)]
                OutputCode.AppendCode(InterfaceCode, GenerateComCompatibilityAttributeCS(ownerSymbol, False, True))
            End If
            ' UseClassSuffix is skipped when the item itself renders as an interface.
            If ownerSymbol.TestModifiers(SymbolModifiers.UseClassSuffix) AndAlso ProjectItem.RenderMode <> ClassRenderMode.Interface Then
                ' generate UseClassSuffix modifier
                OutputCode.AppendCode(InterfaceCode, "[§0(UseClassSuffix=true)] §n", Functions.DeleteFromEnd(GetType(VB6AnnotationAttribute).Name, 9))
            End If
            OutputCode.AppendCode(InterfaceCode, "§0interface §1§n{§n", ownerSymbol.ScopeText, ownerSymbol.NetName)
        End If

        Dim interfaceList As String = ""

        ' introduce special base class conditioned by project type and project settings
        If ProjectItem.IsMtsClass Then
            ' codeBuilder is an MTS component -> inherit from ServicedComponent
            interfaceList = ": ServicedComponent"
        ElseIf ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
            ' replace VB6.DataEnvironment base class with the VB6Library-supplied class
            interfaceList = ": VB6DataEnvironment"
        ElseIf ProjectItem.ImplementsIDisposable Then
            ' we must let classes inheriting from IDisposable implement this interface themselves
            interfaceList = ": IDisposable"
        End If
        ' The separator depends on whether anything came before. For example, IDisposable plus
        ' bound properties gives ": IDisposable, IVB6BoundControl".
        If ProjectItem.BindableProperties.Count > 0 Then
            ' add IVB6BoundControl interface to the list (do not emit, but store for possible adding later)
            interfaceList = interfaceList & Functions.IIF(Of String)(interfaceList.Length = 0, ": ", ", ") & "IVB6BoundControl"
        End If

        Dim hasExtensibilityLibraryInterface As Boolean = False

        ' (re)render implemented interfaces
        For Each interfaceName As String In ProjectItem.ImplementedInterfaces
            Dim translatedInterface As String = interfaceName

            ' find code symbol, then append the type name, fully specified in the project
            Dim ifSymbol As VBSymbol = ProjectItem.FindSymbol(interfaceName, Nothing, True, Nothing, "")
            ' A name is replaced by its full type name only when the symbol resolves to
            ' something outside this project. In-project and unresolved names stay as written.
            If ifSymbol IsNot Nothing AndAlso Not ifSymbol.IsInProject(Project) Then
                translatedInterface = ifSymbol.GetTypeFullName(Project)
            End If

            ' test the translated name
            If Functions.IsAnyOf(translatedInterface, "VBIDE.IDTExtensibility") Then
                ' The test runs on the translated name, so it matches only once the interface
                ' resolves to, or is written as, the full VBIDE name.
                hasExtensibilityLibraryInterface = True
            End If

            ' append to interface string
            interfaceList = interfaceList & Functions.IIF(Of String)(interfaceList.Length = 0, ": ", ", ") & TranslateHelpers.RenameIfReserved(translatedInterface, False)
        Next

        ' For example "public partial class Form1 : IDisposable". "partial " appears only with
        ' a designer, and an empty interface list leaves only a trailing space.
        EmitCode("§0§1class §2 §3§n", ConvertScopeTextCS(ownerSymbol.ScopeText) & GetStaticKeywordCS(),
            Functions.IIF(Of String)(ProjectItem.HasDesigner, "partial ", ""), className, interfaceList)

        ' check for unused class
        EmitCode(GetUnusedMemberWarning(ownerSymbol, Nothing, False, MigrationMode.Off))

        If hasExtensibilityLibraryInterface Then
            EmitCode(VBWarning.GetRemarkText(ownerSymbol, VB6WarningID.ExtensibilityLibrary, 1))
        End If
        EmitCode("{§n")
        CodeIndentLevel += 1

        ' emit all delegate definitions
        EmitDelegateDefinitionsCS()

        ' The blank line follows only when at least one warning was written.
        If ProjectItem.UnsupportedBinaryProperties.Count > 0 Then
            For Each prop As String In ProjectItem.UnsupportedBinaryProperties
                EmitCode(VBWarning.GetRemarkText(ownerSymbol, VB6WarningID.UnsupportedProperty, 0, prop))
            Next
            EmitCode("§n")
        End If

        If ProjectItem.UnsupportedControls.Count > 0 Then
            Dim renderedControlArrays As New List(Of String)()
            EmitCode("#region Unsupported controls§n§n")

            ' add field definitions
            Dim scope As String = Functions.IIF(Of String)(ProjectItem.IsForm, "internal", "private")
            Dim arrayName As String

            ' Form placeholders are internal and all others are private. Every unsupported
            ' control still gets its own warning, even array elements that share a field.
            For Each control As VBSymbol In ProjectItem.UnsupportedControls
                EmitCode(VBWarning.GetRemarkText(ownerSymbol, VB6WarningID.UnsupportedControl, 1, control.TypeName))

                ' check if this is a control array
                Dim controlMatch As Match = Regex.Match(control.NetName, "^(?<name>[\p{L}\d_]+)_\d\d\d$")
                ' Control array elements carry a suffix of exactly three digits, so
                ' "Command1_003" gives the array "Command1" while "Command1_3" stays scalar.
                ' The group value is empty on a failed match and is only used after Success is
                ' checked.
                arrayName = controlMatch.Groups("name").Value
                If Not controlMatch.Success Then
                    ' is it a scalar control?
                    EmitCode("§0 object §1;§n", scope, control.NetName)
                ElseIf Not renderedControlArrays.Contains(arrayName) Then
                    ' a control array -> we must test if the array has already been created
                    EmitCode("§0 §2 §1 = new §2();   // control array§n", scope, arrayName, GetType(VB6UnsupportedControlArray).Name)
                    ' Recording the array name gives one shared field per array however many
                    ' elements follow. Individual elements get no field of their own.
                    renderedControlArrays.Add(arrayName)
                End If
            Next
            EmitCode("§n#endregion§n§n")
        End If

        ' Automation definitions

        ' external data environment encapsulated in a separate class
        If ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
            GenerateDataEnvironmentHeaderCS()
        End If
    End Sub

    Private Sub EmitDelegateDefinitionsCS()
        ' With no delegates nothing is written, not even the heading or the blank line.
        If ProjectItem.DelegateMethods.Count = 0 Then Return

        EmitCode("§t// List of delegates used for callback methods§n")

        Dim scope, returnType As String
        For Each delegateMethod As VBSymbol In ProjectItem.DelegateMethods
            scope = ConvertScopeTextCS(delegateMethod.Scope.ToString())
            returnType = "void"
            ' Subs produce void. Only functions ask for a converted return type.
            If delegateMethod.IsFunction() Then
                returnType = ConvertSymbolTypeCS(delegateMethod, False, False, False, False)
            End If

            ' For example "public delegate int Callback(int x);", indented one level inside
            ' the class.
            EmitCode("§t§0 delegate §1 §2(§3);§n", scope, returnType, delegateMethod.NetName, ConvertSymbolList(delegateMethod.Parameters, Nothing))
        Next

        ' emit empty line
        EmitCode("§n")
    End Sub

    ''' <summary>
    ''' The library initialization call always comes first, so a module's Class_Initialize_VB6
    ''' runs only after it. That call is added only for modules that define Class_Initialize.
    ''' </summary>
    Friend Shared Function GetStaticConstructorCodeCS(prjItem As VBProjectItem) As String
        Dim retVal As String

        retVal = OutputCode.FormatCode("§n#region Static constructor§n§n" &
            "// This static constructor ensures that the VB6 support library be initialized before using current class.§n" &
            "static §0()§n" &
            "{§n", prjItem.GetNetClassName())
        retVal &= OutputCode.FormatCode("§t§p.EnsureVB6LibraryInitialization();§n")

        ' add constructor call code in modules
        If prjItem.RenderMode = ClassRenderMode.Module AndAlso prjItem.IsMethodDefined("Class_Initialize") Then

            ' run the constructor (directives)
            retVal &= OutputCode.FormatCode("§t// Run the original constructor method§n" &
                "§tClass_Initialize_VB6();§n")
        End If

        retVal &= OutputCode.FormatCode("}§n§n#endregion§n§n")
        Return retVal

    End Function

#End Region

#End Region

End Class
