' Carries one VB6 source file through migration: the constructor loads and normalizes its text and
' any companion binary resource file, then FileParser, ExpressionParser, CodeGenerator and
' FormGenerator are each handed this object and fill its statements, symbol tables and generated
' .NET text, and Write emits the code, designer and resx files. Name resolution goes through
' FindSymbol, which searches the method scope on top of SymbolStack, the item's private and public
' tables, other modules and project references. The parsers share mutable state kept here
' (SymbolStack, CodeBlockStack, ProcInfos, WithStack), so PushSymbol/PopSymbol and
' UpdateCodeBlockStack must be called in statement order. Trace instrumentation can also be
' inserted into and removed from FileText, and SaveSourceFile writes the edited text back.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports Microsoft.Win32

Imports DorteTia.VBLibrary
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Events
Imports System.EnterpriseServices

'
' Summary:
'   Represents the entry types of a project.cwp file. When read from
'   a project.cwp file, the Kind fields follow the corresponding VB6
'   ProjectItemKind enumeration, however, new kinds might be created
'   during project item parsing.

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class VBProjectItem : Implements IComparable

    ''' <summary>
    ''' Counts how many times each static local name was registered through RegisterStaticVariable;
    ''' the first registration stores 1.
    ''' </summary>
    Friend LocalStaticVariables As New StringDictionary(Of Integer)
    Friend TemporaryVariableCount As Integer
    Friend TemporaryVariablePreAssignments As String = ""
    Friend TemporaryVariablePostAssignments As String = ""

    Public ReadOnly Project As VBProject
    Public ReadOnly Solution As VBSolution
    Public ReadOnly FileName As String
    Public ReadOnly ResourceFileName As String
    ''' <summary>
    ''' Whole content of the companion .frx/.ctx/.pgx/.dox/.dsx file read by the constructor; stays
    ''' Nothing when the item kind has no such file or the file does not exist.
    ''' </summary>
    Public ReadOnly ResourceFileBytes() As Byte
    ''' <summary>
    ''' When True, SaveSourceFile returns without writing, so edits to FileText stay in memory only.
    ''' </summary>
    Public UsesPositionalPragmas As Boolean
    Public Kind As ProjectItemKind
    Public CandidateName As String
    Public ReadOnly PreProcessPragmas As New List(Of VBPragma)
    Public ReadOnly ImportedNamespaces As New StringDictionary(Of Boolean)
    Public Component As New VBComponent
    Public ReadOnly ImplicitTypes(25) As String
    Public ReadOnly Resources As New ResourceDictionary
    Public ReadOnly Attributes As New StringDictionary(Of String)
    Public ReadOnly BeforeStatements As New List(Of VBStatement)
    Public ReadOnly Statements As New List(Of VBStatement)
    Public BeforeCode As String = ""
    Public ReadOnly PublicSymbols As New VBSymbolCollection
    Public ReadOnly PrivateSymbols As New VBSymbolCollection
    Public ReadOnly EventSymbols As New VBSymbolCollection             ' used to pass Event to EventHander functions
    Public ReadOnly PrivateTypes As New VBSymbolCollection
    Public ReadOnly WithEventsSymbols As New StringDictionary2(Of VBSymbol)             ' WithEventsName > FormDIMSymbol
    Public ReadOnly Properties As New StringDictionary(Of VBPropertyData)
    Public ReadOnly CompilerConstants As New VBSymbolCollection
    Public ReadOnly DelegateMethods As New VBSymbolCollection
    ''' <summary>
    ''' Keyed by control-array name; FindEventSourceName also uses these keys as the "Name_" prefix
    ''' of event handler methods when asked to include control arrays.
    ''' </summary>
    Public ReadOnly ControlArrays As New StringDictionary(Of List(Of VBComponent))
    Public ReadOnly UnsupportedControls As New VBSymbolCollection
    Public ReadOnly UnsupportedBinaryProperties As New List(Of String)
    ''' <summary>
    ''' Holds the closing keyword expected for each open block ("end if", "next", "loop", "wend",
    ''' "end select"), or "end if§" for a single-line If; UpdateCodeBlockStack pushes and pops it
    ''' and clears it at every method header.
    ''' </summary>
    Public ReadOnly CodeBlockStack As New Stack(Of String)
    ''' <summary>
    ''' True while the current physical line contains a single-line If; cleared once a statement
    ''' whose Delimiter is a line break is processed.
    ''' </summary>
    Public InsideSingleLineIf As Boolean = False
    ''' <summary>
    ''' Set by UpdateCodeBlockStack to True only right after an unconditional top-level goto,
    ''' return, exit or end; any other non-comment statement resets it to False.
    ''' </summary>
    Public CandidateForSeparateMethod As Boolean = False
    Public Symbol As VBSymbol    ' the symbol associated with the current project item (module/class/form name etc.)
    Public Name As String        ' e.g. "Form1", "Module1", "Class1", usually the same as Symbol.Name
    Public SourceCode As String
    ''' <summary>
    ''' Kept as text; "0" unless changed elsewhere.
    ''' </summary>
    Public OptionBase As String = "0"
    Public OptionExplicit As Boolean = False
    Public OptionCompare As String = Nothing
    Public RenderMode As ClassRenderMode = ClassRenderMode.Class
    Public DefaultMemberName As String = ""
    Public NewEnumMember As String = ""
    Public ImplementedInterfaces As New List(Of String)
    Public ImplementedInterfacesDict As New StringDictionary(Of String)
    Public ImplementsIDisposable As Boolean
    ''' <summary>
    ''' Keyed by the lower-cased Declare name; each list holds the clone symbols
    ''' CheckDeclareOverload created for call sites with different resolved parameter types.
    ''' </summary>
    Public DeclareOverloads As New Dictionary(Of String, List(Of VBSymbol))
    Public InitializeStatementIndex As Integer = -1
    Public SubTerminateName As String = Nothing
    Public IgnoreSubTerminate As Boolean
    Public ExcludeMethodBody As Boolean
    Public RequiresVBAlias As Boolean = False
    Public IsSerializable As Boolean = False
    Public MtsTransactionMode As TransactionOption = TransactionOption.NotSupported
    Public ImplementedWellKnownInterfaces As New StringDictionary(Of String)
    Public NetCodeText As String = ""
    Public NetDesignerText As String = ""
    Public NetResourcesText As String = ""
    ''' <summary>
    ''' Top of the stack is the scope FindSymbol checks first for locals; PushSymbol with clearIt =
    ''' True discards all outer scopes.
    ''' </summary>
    Public SymbolStack As New Stack(Of VBSymbol)
    Public WithStack As New Stack(Of VBArgument)
    Public WithTextStack As New Stack(Of String)
    ''' <summary>
    ''' Per-method bookkeeping created on first request by GetProcInfo and updated by
    ''' UpdateCodeBlockStack.
    ''' </summary>
    Public ProcInfos As New Dictionary(Of VBSymbol, VBProcedure)
    Public InferredTypes As New Dictionary(Of VBSymbol, String)
    Public RuntimeOnlyProperties As New List(Of String)
    Public BindableProperties As New List(Of String)
    Public DataFieldProperty As String = ""
    ''' <summary>
    ''' Delegate name to parameter list for event delegates declared in this item;
    ''' GetEventDelegateName reuses an entry whose parameters match before adding a new one.
    ''' </summary>
    Public EventDelegates As New StringDictionary(Of VBSymbolCollection)
    Public UsesVB6LibraryDelegates As Boolean
    Public ForemostComponents As New List(Of VBComponent)
    Public BackgroundComponents As New List(Of VBComponent)
    Public ExistingResxFilename As String = ""
    Public ExistingResxFileText As String
    Public ProcessWeight As Single

    ''' <summary>
    ''' Remains Nothing until the constructor assigns the normalized text, so that first assignment
    ''' does not mark the item as modified.
    ''' </summary>
    Private m_FileText As String = Nothing
    Private m_IsModified As Boolean = False

    ''' <summary>
    ''' These names appear both in the code InsertTraceCode writes and in the pattern
    ''' RemoveTraceCode matches, so the two must stay in step.
    ''' </summary>
    Private Const APPTRACE_NAME As String = "AppTrace"
    Private Const TRACE_NAME As String = "trace_"

#Region " w r i t i n g   t h e   C#   s o u r c e   c o d e   f i l e s"

    ''' <summary>
    ''' C# counterpart of Write, reached only through Write when C# output is selected; NetFileName
    ''' and NetDesignerFileName already return the .cs names in that mode.
    ''' </summary>
    Private Sub WriteCS(ByVal outDir As String)
        Dim filePath, designerPath, resourcesPath As String
        If MustBeExcluded Then Return

        ' GetFileName drops any directory part, so the output always lands directly in outDir.
        filePath = ParseHelpers.CombinePath(outDir, System.IO.Path.GetFileName(Me.NetFileName))
        Solution.WriteTextFile(filePath, Me.NetCodeText, "code file", Nothing)

        If HasDesigner Then
            designerPath = ParseHelpers.CombinePath(outDir, System.IO.Path.GetFileName(Me.NetDesignerFileName))
            Solution.WriteTextFile(designerPath, Me.NetDesignerText, "designer code file", Nothing)
            ' A resx file is written only when FormGenerator produced resource text; its name
            ' comes from the code file, e.g. "Form1.cs" gives "Form1.resx".
            If Me.NetResourcesText.Length > 0 Then
                resourcesPath = Path.ChangeExtension(filePath, ".resx")
                Solution.WriteTextFile(resourcesPath, Me.NetResourcesText, "resource file", Nothing)
            End If
        End If
    End Sub

    Private ReadOnly Property NetFileNameCS() As String
        Get
            Return Me.Name + ".cs"
        End Get
    End Property

    Private ReadOnly Property NetDesignerFileNameCS() As String
        Get
            Return Me.Name + ".Designer.cs"
        End Get
    End Property

    ''' <summary>
    ''' Builds a static Program class whose Main optionally starts the startup form; the opening
    ''' lines end inside Main and the closing braces are appended last.
    ''' </summary>
    Public Function GenerateEmptySubMainCS() As String
        Dim code As String
        ' Setting SubMainModule first is what stops Convert from adding another Main when later
        ' items are converted.
        Project.SubMainModule = "Program"
        code = "§n§n// Added by VB Migration Partner§n" + _
                "namespace §0§n" + _
                "{§n" + _
                "static class §1§n" + _
                "{§n" + _
                "§t[STAThread()]§n" + _
                "§tpublic static void Main()§n" + _
                "§t{§n"
        Dim method As VBSymbol
        Dim rtn As String
        rtn = OutputCode.FormatCode(code, Project.NetName, Project.SubMainModule)
        ' The EnableVisualStyles/Application.Run lines are added only when a startup object is
        ' named and resolves to a symbol of the project; otherwise Main stays empty.
        If Me.Project.StartupObject.Length > 0 Then
            method = Project.Symbol.Symbols(Project.StartupObject)
            If method IsNot Nothing Then
                rtn += OutputCode.FormatCode( _
                    "§t§tApplication.EnableVisualStyles();§n" + _
                    "§t§tApplication.Run(§0.DefInstance);§n", method.NetName)
            End If
        End If
        ' Closes the method, the class and the namespace, in that order.
        rtn += OutputCode.FormatCode( _
                "§t}§n" + _
                "}§n" + _
                "}§n")
        Return rtn
    End Function

#End Region

    ''' <summary>
    ''' Reads the file immediately, so the item holds normalized text and resource bytes as soon as
    ''' it is constructed; a missing file is logged rather than thrown at this point.
    ''' </summary>
    Sub New(ByVal fileName As String, ByVal kind As ProjectItemKind, ByVal project As VBProject)
        Me.FileName = fileName
        Me.Kind = kind
        Me.Project = project
        Me.Solution = project.Solution
        Me.Name = Me.Name

        If Not File.Exists(fileName) Then Solution.LogException(ParserMessageCategory.FileNotFound, "File §0 not found", fileName)

        ' replace tab chars as well as trailing white space in textBuf
        ' note: JoyMenu.frm contains a single space as EOL and lf only.
        ' note: zedit.bas and Graph.bas contains tab chars in code

        ' read text from file into textBuf (without contents lock)
        Dim fileContent As String = ParseHelpers.ReadTextFile(fileName, False)

        ' handle PreInclude pragmas
        fileContent = ParseHelpers.ProcessIncludePragmas(fileContent, "preinclude", Project.FilePath)

        ' get exclude method body, if necessary
        fileContent = ProcessExcludeMethodBody(fileContent)

        ' ensure lines are terminated by <cr><lf>
        If Not fileContent.EndsWith(vbCrLf) Then fileContent += vbCrLf
        ' Strips spaces and tabs before every line break and turns bare LF into CR LF, e.g. "x = 1
        ' \t\n" becomes "x = 1\r\n"; the preceding check guarantees the last line is terminated
        ' too.
        fileContent = Regex.Replace(fileContent, "[ \t]*\r?\n", vbCrLf)
        ' First assignment of FileText, which leaves IsModified False.
        Me.FileText = fileContent

        ' if this is a form and original text contains MDIForm, qualifies it
        If kind = ProjectItemKind.Form AndAlso fileContent.Contains(vbCrLf & "Begin VB.MDIForm ") Then
            ' A .frm file is promoted to MDIForm only when a line begins with "Begin VB.MDIForm ";
            ' the resource extension chosen below depends on this updated kind.
            Me.Kind = ProjectItemKind.MDIForm
        End If

        ' get associated resources if any
        Dim resfilename As String = Nothing
        ' Only designer-style kinds have a binary companion file; modules and classes leave
        ' resfilename Nothing.
        Select Case Me.Kind
            Case ProjectItemKind.Form, ProjectItemKind.MDIForm
                resfilename = Path.ChangeExtension(Me.FileName, ".frx")
            Case ProjectItemKind.UserControl
                resfilename = Path.ChangeExtension(Me.FileName, ".ctx")
            Case ProjectItemKind.PropertyPage
                resfilename = Path.ChangeExtension(Me.FileName, ".pgx")
            Case ProjectItemKind.UserDocument
                resfilename = Path.ChangeExtension(Me.FileName, ".dox")
            Case ProjectItemKind.DataEnvironment
                resfilename = Path.ChangeExtension(Me.FileName, ".dsx")
        End Select

        If resfilename IsNot Nothing AndAlso File.Exists(resfilename) Then
            Me.ResourceFileName = resfilename
            Me.ResourceFileBytes = File.ReadAllBytes(resfilename)
        End If

        ' Lets registered extenders inspect or change the item once its text and resources are
        ' loaded.
        ExtenderManager.Notify(OperationType.ProjectItemRead, Me.Solution, Me.Project, Me, Nothing, Nothing, Nothing)
    End Sub

    Public Function ProcessExcludeMethodBody(ByVal text As String) As String
        Dim mustExclude As Boolean = Me.Project.ExcludeMethodBody
        Dim pat As String = "(?<=^|\n)[ \t]*" + VBPragma.Prefix + "\s*setoption\s+ExcludeMethodBody\s*(,\s*(?<value>.*?))?(\r\n|\n|$)"
        Dim m As Match = Regex.Match(text, pat, RegexOptions.IgnoreCase)
        If m.Success Then
            Dim value As String = m.Groups("value").Value
            If Functions.IsAnyOf(value, "False") Then
                mustExclude = False
            Else
                mustExclude = True
            End If
        End If

        If Not mustExclude Then Return text

        ' Both flags are set only when bodies really are being excluded; an unchanged text is
        ' returned before this point otherwise.
        Me.ExcludeMethodBody = True
        Me.Solution.HasExcludedMethodBody = True

        ' handle multiline concatenation
        pat = "[ \t]+_\s*(\r\n|\n)[ \t]*"
        ' Joins continuation lines first so a header split over several lines is matched as one
        ' line, e.g. "Sub A(x, _\r\n   y)" becomes "Sub A(x, y)"; the whole returned text
        ' therefore has fewer lines.
        text = Regex.Replace(text, pat, " ")

        Dim sb As New StringBuilder
        Dim excludeIsOn As Boolean = True
        Dim startIndex As Integer = 0
        ' Matches either a procedure header (group "start", optionally preceded by
        ' Public/Private/Friend/Static) or an End Sub/Function/Property line (group "end"), each
        ' at the start of a line.
        pat = "(?<=^|\n)[ \t]*(((Public|Private|Friend|Static)\s+)*(?<start>Sub|Function|Property)\b.+?|End\s+(?<end>Sub|Function|Property))(\r\n|\n|$)"
        For Each m In Regex.Matches(text, pat, RegexOptions.IgnoreCase)
            ' Two-state scan: while excludeIsOn, text outside procedures is copied together with
            ' the header that ends it; the matching End line then replaces the whole body with a
            ' placeholder comment.
            If excludeIsOn AndAlso m.Groups("start").Success Then
                sb.Append(text.Substring(startIndex, m.Index - startIndex))
                sb.Append(m.Value)
                startIndex = m.Index + m.Length
                excludeIsOn = False
            ElseIf Not excludeIsOn AndAlso m.Groups("end").Success Then
                sb.AppendLine("' EXCLUDED: ...")
                sb.Append(m.Value)
                startIndex = m.Index + m.Length
                excludeIsOn = True
            Else
                sb.AppendLine("' UNABLE TO EXCLUDE STATEMENTS FROM THIS POINT ON")
                sb.Append(text.Substring(startIndex))
                startIndex = text.Length
                Exit For
            End If
        Next
        ' No header or End line was matched at all, so the text with continuations already joined
        ' is returned.
        If startIndex = 0 AndAlso sb.Length = 0 Then Return text
        sb.Append(text.Substring(startIndex))
        Return sb.ToString
    End Function

#Region " s o u r c e   c o d e - i n d e p e n d e n t   p r o p e r t i e s "

    ''' <summary>
    ''' Qualifies the item by its project, e.g. project "Proj" and item "Form1" give "Proj.Form1".
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return Me.Project.Name + "." + Me.Name
        End Get
    End Property

    ''' <summary>
    ''' "Form1" gives "Form1.vb", or "Form1.cs" when C# output is selected.
    ''' </summary>
    Public ReadOnly Property NetFileName() As String
        Get
            If TranslateHelpers.UseCSharp Then Return NetFileNameCS
            Return Me.Name + ".vb"
        End Get
    End Property

    Public ReadOnly Property IsForm() As Boolean
        Get
            Return Me.Kind = ProjectItemKind.Form OrElse Me.Kind = ProjectItemKind.MDIForm
        End Get
    End Property

    ''' <summary>
    ''' Forms, MDI forms, user controls, property pages and user documents get a designer file;
    ''' Write and Convert rely on this test.
    ''' </summary>
    Public ReadOnly Property HasDesigner() As Boolean
        Get
            Return Me.IsForm OrElse Me.RendersAsUserControl
        End Get
    End Property

    Public ReadOnly Property IsPublicClass() As Boolean
        Get
            ' Only items whose symbol is public in a non-Exe project count; Symbol must already be
            ' set.
            Return Me.Project.Kind <> ProjectKind.Exe AndAlso Me.Symbol.Scope = SymbolScope.Public
        End Get
    End Property

    Public ReadOnly Property IsMtsClass() As Boolean
        Get
            Return Me.MtsTransactionMode <> TransactionOption.NotSupported
        End Get
    End Property

    Public ReadOnly Property NetDesignerFileName() As String
        Get
            If TranslateHelpers.UseCSharp Then Return NetDesignerFileNameCS
            Return Me.Name + ".Designer.vb"
        End Get
    End Property

    ''' <summary>
    ''' Name of the resx file, e.g. "Form1" gives "Form1.resx"; Write itself builds the resx path
    ''' from the code file name instead.
    ''' </summary>
    Public ReadOnly Property NetResourcesFileName() As String
        Get
            Return Me.Name + ".resx"
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Property pages and user documents are treated as user controls for designer generation.
    ''' </summary>
    Public Function RendersAsUserControl() As Boolean
        Return Me.Kind = ProjectItemKind.UserControl OrElse Me.Kind = ProjectItemKind.PropertyPage OrElse _
                Me.Kind = ProjectItemKind.UserDocument
    End Function

    Public Function RendersAsPushButtonControl() As Boolean
        ' Reads the DefaultCancel property of the item's own component, defaulting to False when
        ' it is absent.
        Return Me.RendersAsUserControl AndAlso Me.Component.GetPropertyValue(Of Boolean)("DefaultCancel", False)
    End Function

    Public Function GetAttributeValue(ByVal propName As String, ByVal defaultValue As String) As String
        Return Attributes.GetValue(propName, defaultValue)
    End Function

    ''' <summary>
    ''' Maps class attributes to an Instancing value: VB_Exposed not "True" gives "Private"; exposed
    ''' but not creatable gives "PublicNotCreatable"; otherwise MultiUse (missing MultiUse attribute
    ''' counts as "-1") or SingleUse, prefixed with "Global" when VB_GlobalNameSpace is "True".
    ''' Comparisons are exact string matches, so "false" would not count as "False".
    ''' </summary>
    Public Function GetInstancingProperty() As String
        If GetAttributeValue("VB_Exposed", "False") = "False" Then
            Return "Private"
        ElseIf GetAttributeValue("VB_Creatable", "False") = "False" Then
            Return "PublicNotCreatable"
        Else
            Dim rtn As String = IIF(Me.GetAttributeValue("MultiUse", "-1") = "-1", "MultiUse", "SingleUse")
            If GetAttributeValue("VB_GlobalNameSpace", "False") = "True" Then
                rtn = "Global" + rtn
            End If
            Return rtn
        End If
    End Function

    ''' <summary>
    ''' When an interface is generated the class itself takes a derived name, e.g. "Widget" becomes
    ''' "WidgetClass", so the original name can go to the interface.
    ''' </summary>
    Public Function GetNetClassName() As String
        Dim rtn As String = Me.Symbol.NetName
        If Me.GeneratesInterface Then
            rtn = DropSquareBrackets(rtn) + "Class"
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' True when the render mode is ClassAndInterface or Interface, when the symbol carries
    ''' MissingAs (set by ResolveSymbolTypes on classes another item implements), or when
    ''' compatibility must be preserved and NewEnumMember is set.
    ''' </summary>
    Public Function GeneratesInterface() As Boolean
        If Me.RenderMode <> ClassRenderMode.ClassAndInterface AndAlso _
           Me.RenderMode <> ClassRenderMode.Interface AndAlso _
           Not Me.Symbol.TestModifiers(SymbolModifiers.MissingAs) AndAlso _
           (Not Me.MustPreserveCompatibility OrElse String.IsNullOrEmpty(Me.NewEnumMember)) Then Return False
        Return True
    End Function

    Public Function GenerateEventDispatchers() As Boolean
        Return Me.RendersAsUserControl AndAlso Me.Symbol.GetBooleanPragma("generateeventdispatchers", True)
    End Function

    Public ReadOnly Property MustBeExcluded() As Boolean
        Get
            ' Safe before the item symbol exists: a Nothing Symbol means the file is not excluded.
            Return Me.Symbol IsNot Nothing AndAlso Me.Symbol.GetBooleanPragma("excludecurrentfile", False)
        End Get
    End Property

    ''' <summary>
    ''' Looks for a delegate type matching the event's parameters in this order: a VB6 library
    ''' handler, this item's EventDelegates, then the project's (only when this item does not
    ''' generate dispatchers); otherwise it optionally creates one. nsName and insideVB6Library
    ''' report where the returned name lives.
    ''' </summary>
    Public Function GetEventDelegateName(ByVal eventSymbol As VBSymbol, ByVal createIfNotFound As Boolean, _
                                         Optional ByRef insideVB6Library As Boolean = False, Optional ByRef nsName As String = Nothing) As String

        Dim eventName As String
        Dim eventParams As VBSymbolCollection = eventSymbol.Parameters
        Dim kvp As KeyValuePair(Of String, VBSymbolCollection)
        Dim projectName As String

        eventName = Me.GetVB6EventDelegateName(eventParams)

        If eventName.Length > 0 Then
            insideVB6Library = True
            ' The namespace is the full name of VB6EventHandler up to its last dot.
            nsName = GetType(VB6EventHandler).FullName.Substring(0, GetType(VB6EventHandler).FullName.LastIndexOf("."c))
            Return eventName
        End If

        ' try to detect an already defined event delegate
        projectName = OutputCode.FormatCode("§0.§1", Me.Project.NetName, Me.Symbol.NetName)
        nsName = projectName

        For Each kvp In Me.EventDelegates
            If eventParams.IsEqual(kvp.Value, Me, False) Then
                Return kvp.Key
            End If
        Next

        If Not Me.GenerateEventDispatchers Then
            ' if this project item doesn't generate event dispatchers, look in the project
            nsName = Me.Project.NetName
            For Each kvp In Me.Project.EventDelegates
                If eventParams.IsEqual(kvp.Value, Me, False) Then
                    Return kvp.Key
                End If
            Next
        End If

        ' Without createIfNotFound and with no match, eventName is still the empty string from
        ' GetVB6EventDelegateName, so callers receive "".
        If createIfNotFound Then
            ' not found event delegate, define a new one
            ' the default is BaseType.EventName + "EventHandler"

            eventName = eventSymbol.NetName + "EventHandler"

            If Me.GenerateEventDispatchers Then
                ' create the event handler in this class
                Me.EventDelegates.Add(eventName, eventParams)
                nsName = projectName
            ElseIf Me.Project.EventDelegates.ContainsKey(eventName) Then
                ' try at most 1000 times
                For i As Integer = 1 To 1000
                    Dim testName As String = OutputCode.FormatString("§0§1EventHandler", eventSymbol.NetName, i, "EventHandler")
                    If Not Me.Project.EventDelegates.ContainsKey(testName) Then
                        eventName = testName
                        Exit For
                    End If
                Next

                Me.Project.EventDelegates.Add(eventName, eventParams)
                nsName = Me.Project.NetName
            Else
                Me.Project.EventDelegates.Add(eventName, eventParams)
                nsName = Me.Project.NetName
            End If
        End If
        Return eventName
    End Function

    ''' <summary>
    ''' Returns the name of a library event handler whose dispatcher has a public instance
    ''' EventHandler method with exactly the event's parameter types, or "" when no parameter type
    ''' maps to .NET or no dispatcher fits.
    ''' </summary>
    Private Function GetVB6EventDelegateName(ByVal eventParams As VBSymbolCollection) As String

        Dim argTypes As New List(Of System.Type)

        For Each param As VBSymbol In eventParams
            Dim paramType As System.Type = ConvertTypeNameToNetType(param.TypeName, Nothing, False)
            If paramType Is Nothing Then Return ""
            ' Parameters without ByVal are ByRef in VB6, so the .NET type becomes a by-reference
            ' type to match the dispatcher signature exactly.
            If Not param.TestModifiers(SymbolModifiers.ByVal) Then paramType = paramType.MakeByRefType
            argTypes.Add(paramType)
        Next

        For Each eventDispatcherType As System.Type In TranslateHelpers.EventDispatchers
            Dim args() As System.Type = argTypes.ToArray
            ' ExactBinding stops a signature that would match only through widening conversions
            ' from being accepted.
            Dim eventHandlerMi As MethodInfo = eventDispatcherType.GetMethod("EventHandler", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.ExactBinding, Nothing, args, Nothing)
            If eventHandlerMi IsNot Nothing Then
                ' The handler name is the dispatcher's full name with "EventDispatcher" replaced
                ' by "EventHandler", trimmed of the VB6EventDispatcher namespace, e.g. "<that
                ' namespace>.XEventDispatcher" gives "XEventHandler".
                Dim eventTypeName As String = eventDispatcherType.FullName.Replace("EventDispatcher", "EventHandler")
                If (eventTypeName.StartsWith(GetType(VB6EventDispatcher).Namespace + ".")) Then eventTypeName = eventTypeName.Substring(GetType(VB6EventDispatcher).Namespace.Length + 1)
                Return eventTypeName
            End If
        Next
        Return ""
    End Function

    Public Property FileText() As String
        Get
            Return m_FileText
        End Get
        Set(ByVal Value As String)
            ' Only a real change to already loaded text marks the item modified; setting an equal
            ' string does not.
            If m_FileText IsNot Nothing AndAlso m_FileText <> Value Then m_IsModified = True
            m_FileText = Value
        End Set
    End Property

    Public Property IsModified() As Boolean
        Get
            Return m_IsModified
        End Get
        Set(ByVal value As Boolean)
            m_IsModified = value
        End Set
    End Property

    Public Sub SaveSourceFile()
        If UsesPositionalPragmas Then Return
        ' Writes back with Encoding.Default, the system ANSI code page on .NET Framework, and then
        ' clears the modified flag.
        File.WriteAllText(Me.FileName, m_FileText, Encoding.Default)
        m_IsModified = False
    End Sub

    ''' <summary>
    ''' clearIt is used when entering a new top-level scope so no stale outer scope remains on the
    ''' stack.
    ''' </summary>
    Public Sub PushSymbol(ByVal symbol As VBSymbol, Optional ByVal clearIt As Boolean = False)
        If clearIt Then SymbolStack.Clear()
        SymbolStack.Push(symbol)
    End Sub

    Public Function PopSymbol() As VBSymbol
        ' Popping an empty stack returns Nothing instead of throwing.
        If SymbolStack.Count > 0 Then Return SymbolStack.Pop()
        If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
        Return Nothing
    End Function

    Public Function PeekSymbol() As VBSymbol
        If SymbolStack.Count > 0 Then Return SymbolStack.Peek()
        If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
        Return Nothing
    End Function

    ''' <summary>
    ''' FindSymbol checks this before peeking so lookups outside any method skip the local-scope
    ''' step.
    ''' </summary>
    Public Function CanPeekSymbol() As Boolean
        Return SymbolStack.Count > 0
    End Function

    Public Sub ParseStatements()
        Dim parser As FileParser
        Solution.LogInfo("Parsing project item §0", FileName)
        parser = New FileParser(Me)
        parser.Parse()
        ' Progress step 1 of the three steps reported per item (statements, expressions,
        ' conversion).
        Solution.AdvanceProgress(Me, 1)
        ExtenderManager.Notify(OperationType.ProjectItemParseStatementsCompleted, Me.Solution, Me.Project, Me, Nothing, Nothing, Nothing)
    End Sub

    Public Sub ParseExpressions()
        Dim parser As ExpressionParser
        Solution.LogInfo("Processing project item §0", FileName)
        parser = New ExpressionParser(Me)
        parser.Parse()
        Solution.AdvanceProgress(Me, 2)
        ExtenderManager.Notify(OperationType.ProjectItemParseExpressionsCompleted, Me.Solution, Me.Project, Me, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Produces NetCodeText and, for designer items, the designer and resource text that Write
    ''' later saves.
    ''' </summary>
    Public Sub Convert()
        Dim converter As CodeGenerator, formConverter As FormGenerator

        Solution.LogInfo("Converting project item §0", FileName)
        ' collect unused temporary strings
        DebugHelpers.GCCollect(1)

        converter = New CodeGenerator(Me)
        Me.NetCodeText = converter.Convert

        If Me.HasDesigner Then
            DebugHelpers.GCCollect(1)
            formConverter = New FormGenerator(Me)
            Me.NetDesignerText = formConverter.GenerateFormCode
            Me.NetResourcesText = formConverter.GenerateResourceCode
        End If

        ' create the Sub Main() method in the current project item
        ' but only if no Sub Main module has been generated yet
        If Project.SubMainModule.Length <= 0 AndAlso Not Symbol.GetBooleanPragma("excludecurrentfile", False) Then
            ' Only the first eligible item adds a Main, because generating it sets
            ' Project.SubMainModule and later items then fail the check on SubMainModule; VB
            ' output needs UsesSubMain in a non-DLL project, C# output needs a StartupObject other
            ' than "(None)".
            If Me.Project.UsesSubMain AndAlso Not Me.Project.RenderAsDll Then
                NetCodeText += GenerateEmptySubMain()
            ElseIf TranslateHelpers.UseCSharp AndAlso Me.Project.StartupObject <> "(None)" Then
                NetCodeText += GenerateEmptySubMainCS()
            End If
        End If

        Solution.AdvanceProgress(Me, 3)
        ExtenderManager.Notify(OperationType.ProjectItemConvertCompleted, Me.Solution, Me.Project, Me, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' For VB output, adds a module named "SubMainModule" with an empty Sub Main; with C# selected
    ''' it produces the Program class instead.
    ''' </summary>
    Friend Function GenerateEmptySubMain() As String
        If TranslateHelpers.UseCSharp Then Return GenerateEmptySubMainCS()

        Me.Project.SubMainModule = "SubMainModule"
        Dim code As String = "§n§nModule §0§n" + _
                "§t' Added by VB Migration Partner§n" + _
                "§tSub Main()§n" + _
                "§tEnd Sub§n" + _
                "End Module§n"
        Return OutputCode.FormatCode(code, Me.Project.SubMainModule)
    End Function

    Public Function ReadExistingResxSection(ByVal component As VBComponent, ByVal propertyName As String, Optional ByVal defaultValue As Byte() = Nothing) As Byte()
        ' retrieve an existing resource code, if given
        Dim reusePath As String = component.Symbol.GetTextPragma("reuseresxfiles", "")
        If reusePath.Length = 0 Then Return defaultValue

        If Me.ExistingResxFilename <> reusePath Then
            Me.ExistingResxFilename = reusePath
            Me.ExistingResxFileText = ""
            Dim prjPath As String = Path.GetFileName(Me.Project.FilePath)
            reusePath = reusePath.Replace("${ProjectPath}", prjPath)
            ' A relative path is resolved against the project FilePath.
            If Not Path.IsPathRooted(reusePath) Then reusePath = Path.Combine(Me.Project.FilePath, reusePath)

            Dim resxFilename As String = Path.ChangeExtension(Path.GetFileName(Me.FileName), ".resx")
            resxFilename = Path.Combine(reusePath, resxFilename)
            If Not File.Exists(resxFilename) Then
                resxFilename = Regex.Replace(resxFilename, "\.resx$", "_frm.resx", RegexOptions.IgnoreCase)
                If Not File.Exists(resxFilename) Then
                    ' try UserControls as well
                    resxFilename = Regex.Replace(resxFilename, "_frm\.resx$", "_ctrl.resx", RegexOptions.IgnoreCase)
                    If Not File.Exists(resxFilename) Then Return defaultValue
                End If
            End If

            ' Read errors are swallowed; the cached text stays empty and defaultValue is returned.
            Try
                Me.ExistingResxFileText = File.ReadAllText(resxFilename)
            Catch
            End Try
        End If

        If Me.ExistingResxFileText.Length = 0 Then Return defaultValue
        Dim key As String = ""
        ' Index -1 means the control is not part of an array: "Image1.Picture"; array element 2
        ' gives "_Image1_2.Picture".
        If component.Index = -1 Then
            key = component.Name + "." + propertyName
        Else
            key = String.Format("_{0}_{1}.{2}", component.Name, component.Index, propertyName)
        End If
        ' Matches the data element named by the escaped key and captures its value lazily;
        ' Singleline lets the value span several lines.
        Dim pattern As String = OutputCode.FormatCode( _
                            "<data name=""§0"".+?>" + _
                            "\s+<value>(?<data>.+?)\s+</value>" + _
                            "\s+</data>", Regex.Escape(key))

        Dim m As Match = Regex.Match(Me.ExistingResxFileText, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Return defaultValue
        Dim text As String = m.Groups("data").Value
        ' Line breaks and indentation inside the stored value are removed before decoding; text
        ' that is not valid base64 makes FromBase64String throw a FormatException.
        text = Regex.Replace(text, "\s+", "", RegexOptions.Singleline)

        Return System.Convert.FromBase64String(text)

    End Function

    ''' <summary>
    ''' Warnings are found by scanning the generated code one line at a time; each VBWarning gets
    ''' its 1-based line number, and filter is a bit mask tested with And.
    ''' </summary>
    Public Function GetWarnings(Optional ByVal filter As WarningKind = WarningKind.All) As VBWarning()
        Dim warnings As New List(Of VBWarning)
        Dim lines As New LineSplitter(Me.NetCodeText)
        For i As Integer = 0 To lines.Length - 1
            If (VBWarning.GetWarningKind(lines(i)) And filter) <> 0 Then
                warnings.Add(New VBWarning(Me, i + 1, lines(i)))
            End If
        Next
        Return warnings.ToArray
    End Function

    ''' <summary>
    ''' Same scan as GetWarnings, but warnings are bucketed by WarningID, each list keeping line
    ''' order.
    ''' </summary>
    Public Function GetWarningGroups(Optional ByVal filter As WarningKind = WarningKind.All) As Dictionary(Of String, List(Of VBWarning))
        Dim groups As New Dictionary(Of String, List(Of VBWarning))
        Dim lines As New LineSplitter(Me.NetCodeText)
        For i As Integer = 0 To lines.Length - 1
            If (VBWarning.GetWarningKind(lines(i)) And filter) <> 0 Then
                Dim w As New VBWarning(Me, i + 1, lines(i))
                Dim g As List(Of VBWarning) = Nothing
                If Not groups.TryGetValue(w.WarningID, g) Then
                    g = New List(Of VBWarning)
                    groups.Add(w.WarningID, g)
                End If
                g.Add(w)
            End If
        Next
        Return groups
    End Function

    ''' <summary>
    ''' Runs after symbols exist: types are evaluated recursively from the item symbol, designer
    ''' items then get component types, and each implemented class or user control is flagged
    ''' MissingAs so GeneratesInterface returns True for it.
    ''' </summary>
    Public Sub ResolveSymbolTypes()
        Dim interfaceSymbol As VBSymbol
        ResolveSymbolType(Me.Symbol, True)
        If Me.HasDesigner Then ResolveComponentTypes()
        For Each interfaceName As String In ImplementedInterfaces
            interfaceSymbol = FindSymbol(interfaceName, Nothing, False)
            If interfaceSymbol IsNot Nothing AndAlso (interfaceSymbol.Kind = SymbolKind.Class OrElse interfaceSymbol.Kind = SymbolKind.UserControl) Then
                interfaceSymbol.SetModifiers(SymbolModifiers.MissingAs)
            ElseIf VB6SpecialMethods.ConditionalBreak(0) Then
                Debugger.Break()
            End If
        Next

        ExtenderManager.Notify(OperationType.ProjectItemResolveSymbolTypesCompleted, Me.Solution, Me.Project, Me, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Only value-carrying kinds get their type evaluated; other kinds, such as modules, are only
    ''' descended into when recurse is True.
    ''' </summary>
    Private Sub ResolveSymbolType(ByVal symbol As VBSymbol, ByVal recurse As Boolean)
        Select Case symbol.Kind
            Case SymbolKind.ClassVar, SymbolKind.Function, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Component, _
                SymbolKind.TypeItem, SymbolKind.PropertyGet, SymbolKind.Const
                symbol.EvalTypeSymbol(Me)
            Case SymbolKind.Literal, SymbolKind.EnumItem, SymbolKind.Property
                ' evaluate constant value
                symbol.EvalTypeSymbol(Me)
                If symbol.TypeSymbol Is Nothing AndAlso Not ParseHelpers.IsFrameworkName(symbol.TypeName, False) Then
                    If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
                End If
        End Select

        If recurse AndAlso symbol.HasSymbols Then
            For Each childSymbol As VBSymbol In symbol.Symbols
                ResolveSymbolType(childSymbol, recurse)
            Next
        End If
    End Sub

    Private Sub ResolveComponentTypes()
        ' The item's root component gets the .NET base class for its kind before its child
        ' controls are resolved.
        Me.Component.NetType = GetNetBaseClass(Me.Kind)
        If Me.Kind = ProjectItemKind.MDIForm Then
            Dim startupMdiChild As VBProjectItem = Me.Project.GetProjectItemByName(Me.Project.StartupObject)
            ' If the startup object is an MDI child form, the MDI form becomes the startup object
            ' instead, e.g. StartupObject "Form2" with MDIChild True and MDI form "MDIForm1" gives
            ' StartupObject "MDIForm1" and StartupMdiChild "Form2".
            If startupMdiChild IsNot Nothing AndAlso Not startupMdiChild Is Me AndAlso startupMdiChild.Component.GetPropertyValue(Of Boolean)("MDIChild", False) Then
                Me.Project.StartupMdiChild = Me.Project.StartupObject
                Me.Project.StartupObject = Me.Name
            End If
        End If

        Dim childComponent As VBComponent
        Dim componentSymbol As VBSymbol
        For Each childComponent In Me.Component.GetChildComponents(False)
            ' Resolution order per control: a known .NET type (whose DLL is then referenced), then
            ' a user control defined in another item (default user-control type, keeping the VB6
            ' type name), and otherwise a VB6Placeholder recorded in UnsupportedControls.
            childComponent.NetType = ConvertTypeNameToNetType(childComponent.TypeName, Nothing, True)
            If childComponent.NetType Is Nothing Then
                ' try to find a component declared in a different project item 
                componentSymbol = FindTypeSymbol(childComponent.TypeName, Nothing)
                If componentSymbol IsNot Nothing AndAlso componentSymbol.Kind = SymbolKind.UserControl Then
                    ' the component type is a user defined control 
                    childComponent.NetType = ExternalObjectsHelpers.DefaultUserControlType
                    childComponent.NetTypeName = childComponent.TypeName
                Else
                    If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
                    childComponent.NetType = GetType(VB6Placeholder)
                    UnsupportedControls.Add(childComponent.Symbol)
                End If
            Else
                Project.EnsureDllIsReferenced(childComponent.NetType)
            End If
            ' Fills TypeSymbol only when earlier steps left it empty, using the VB6 type name.
            If childComponent.Symbol.TypeSymbol Is Nothing Then
                childComponent.Symbol.TypeSymbol = FindSymbol(childComponent.TypeName, Nothing)
            End If
        Next
    End Sub

    Public Function ParsePragma(ByVal code As String, ByVal context As VBSymbol, ByVal generationStep As Boolean) As VBPragma
        Dim pragma As New VBPragma(code, context)

        If Not pragma.IsValid Then Return pragma

        ' only associate the pragma if it is of interest at this point in the compilation process
        If pragma.SyntaxInfo.Behavior = PragmaBehavior.DoNothing OrElse _
            (pragma.SyntaxInfo.Behavior = PragmaBehavior.AssociateAtParsing AndAlso generationStep = True) OrElse _
            (pragma.SyntaxInfo.Behavior = PragmaBehavior.AssociateAtGeneration AndAlso generationStep = False) Then Return pragma

        ' find the symbol to associate the pragma with
        ' user defined symbols are search in case insensitive manner
        If IsAnyOf(pragma.Scope, "project:", "") Then Return pragma

        ' Only Type and Enum contexts stay, so scope names resolve against their members; other
        ' contexts resolve from item level.
        If context.Kind <> SymbolKind.Type AndAlso context.Kind <> SymbolKind.Enum Then
            context = Nothing
        End If
        Dim symb As VBSymbol = Me.FindSymbol(pragma.Scope, context)

        If symb Is Nothing Then
            Me.Solution.LogWarning(ParserMessageCategory.UnknownPragma, "Unknown scope §0 in pragma: §1", pragma.Scope, code)
            Return Nothing
        End If

        If symb.Kind = SymbolKind.Parameter AndAlso pragma.SyntaxInfo.Behavior = PragmaBehavior.AssociateAtParsing Then
            ' procedure parameters are not processed right away
            Return pragma
        End If

        If Not pragma.SyntaxInfo.MultiAllowed AndAlso symb.Pragmas.Contains(pragma) Then
            Me.Solution.LogWarning(ParserMessageCategory.UnknownPragma, "Multiple occurrence of this pragma are ignored: §0", code)
            Return Nothing
        End If

        symb.Pragmas.Add(pragma)
        Return pragma
    End Function

    ''' <summary>
    ''' Builds a per-call-site variant of a Declare whose Long or Any parameters need concrete
    ''' types, returning Nothing when no parameter needed it so the original Declare is used. The
    ''' arguments list must hold at least ParametersCount items, otherwise indexing fails.
    ''' </summary>
    Public Function CheckDeclareOverload(ByVal declareSymbol As VBSymbol, ByVal arguments As List(Of VBArgument)) As VBSymbol

        Dim newSymbol As VBSymbol = declareSymbol.CreateCloneSymbol(declareSymbol.Name, declareSymbol.ParentSymbol, False)
        Dim foundCallBack As Boolean = False

        For i As Integer = 0 To declareSymbol.ParametersCount - 1
            Dim param As VBSymbol = declareSymbol.Parameters(i)
            Dim arg As VBArgument = arguments(i)
            Dim newParam As VBSymbol = param.CreateCloneSymbol(param.Name, newSymbol, False)

            ' test for AddressOf
            If IsAnyOf(param.TypeName, "Long", "Any") AndAlso EqualStrings(arg.Symbol.Name, "AddressOf") Then

                ' check or generate secondary delegate to use
                foundCallBack = True

                ' An AddressOf argument turns the parameter into a ByVal delegate typed by the
                ' callback found or created for the target method.
                Dim callBackSymb As VBSymbol = Me.CheckCreateDelegate(arg.Operands(0).GetRightmostOperand(Nothing).Symbol, declareSymbol)
                newParam.TypeName = callBackSymb.Name
                newParam.TypeSymbol = callBackSymb
                newParam.SetModifiers(SymbolModifiers.ByVal)
                newParam.ClearModifiers(SymbolModifiers.ByRef)
                newSymbol.SetModifiers(SymbolModifiers.HasCallbackParameters)

            ElseIf EqualStrings(param.TypeName, "Any") Then

                ' determine correct type (either String or Long)
                foundCallBack = True

                Dim typeSymbol As VBSymbol = arg.GetTypeSymbol(Me)
                Dim argText As String = arg.Symbol.Name
                ' For an argument written with ByVal, the inner operand supplies the text that is
                ' tested.
                If argText = "byval" AndAlso arg.Operands.Count = 1 Then argText = arg.Operands(0).Symbol.Name
                ' Fixed-length string arguments become String; an Integer literal such as "10" or
                ' "&HFF" is widened to Long.
                If argText = "String*" Then
                    typeSymbol = VBSymbol.PrimitiveTypes("string")
                ElseIf typeSymbol.Name = "Integer" AndAlso Regex.IsMatch(argText, "^(\d+|&H[0-9A-Fa-f]+)$") Then
                    ' if the argument is a numeric constant, force it to a long type
                    typeSymbol = VBSymbol.PrimitiveTypes("long")
                End If

                newParam.TypeName = typeSymbol.Name
                newParam.TypeSymbol = typeSymbol
                If param.TestModifiers(SymbolModifiers.ByVal) OrElse EqualStrings(arg.Symbol.Name, "ByVal") Then
                    newParam.SetModifiers(SymbolModifiers.ByVal)
                    newParam.ClearModifiers(SymbolModifiers.ByRef)
                End If

            End If
        Next
        If Not foundCallBack Then Return Nothing

        ' check if there is already a similar symbol
        Dim key As String = newSymbol.Name.ToLower
        Dim [overloads] As List(Of VBSymbol) = Nothing
        If Not Me.DeclareOverloads.TryGetValue(key, [overloads]) Then
            [overloads] = New List(Of VBSymbol)
            [overloads].Add(newSymbol)
            Me.DeclareOverloads.Add(key, [overloads])
            Return newSymbol
        Else
            Dim dupl As List(Of VBSymbol) = newSymbol.CompareSignatures([overloads], True)
            If dupl.Count > 0 Then Return dupl(0)

            ' Otherwise, add the new symbol and create a new declare method
            [overloads].Add(newSymbol)
            Return newSymbol
        End If

    End Function

    ''' <summary>
    ''' Reuses a delegate whose signature matches the callback method, widening a Private delegate
    ''' to the Declare's scope when needed; otherwise clones the method as "&lt;Declare&gt;_CBK"
    ''' (adjusted by GetAvailableName) under this item's symbol.
    ''' </summary>
    Public Function CheckCreateDelegate(ByVal symbol As VBSymbol, ByVal declareSymb As VBSymbol) As VBSymbol
        Dim tmp As VBSymbol
        Dim delegateName As String

        ' check if method already exists
        For Each m As VBSymbol In DelegateMethods
            If m.CompareSignature(symbol, True) Then
                If m.Scope = SymbolScope.Private AndAlso declareSymb.Scope <> SymbolScope.Private Then
                    m.Scope = declareSymb.Scope
                End If
                Return m
            End If
        Next

        ' create a new delegate from the sub
        delegateName = OutputCode.FormatCode("§0_CBK", declareSymb.Name)
        delegateName = DelegateMethods.GetAvailableName(delegateName)
        tmp = symbol.CreateCloneSymbol(delegateName, Me.Symbol, True)
        tmp.Scope = declareSymb.Scope
        DelegateMethods.Add(tmp)
        Return tmp
    End Function


    ''' <summary>
    ''' Excluded items write nothing; the code file is always written, and designer items add the
    ''' designer file plus a resx whose name comes from the code file, e.g. "Form1.vb" gives
    ''' "Form1.resx".
    ''' </summary>
    Public Sub Write(ByVal outDir As String)
        If TranslateHelpers.UseCSharp Then
            WriteCS(outDir)
            Return
        End If

        Dim filePath, designerPath, resourcesPath As String
        If MustBeExcluded Then Return

        filePath = ParseHelpers.CombinePath(outDir, Path.GetFileName(Me.NetFileName))
        Solution.WriteTextFile(filePath, Me.NetCodeText, "code file", Nothing)

        If HasDesigner Then
            designerPath = ParseHelpers.CombinePath(outDir, Path.GetFileName(Me.NetDesignerFileName))
            Solution.WriteTextFile(designerPath, Me.NetDesignerText, "designer code file", Nothing)
            If Me.NetResourcesText.Length > 0 Then
                resourcesPath = Path.ChangeExtension(filePath, ".resx")
                Solution.WriteTextFile(resourcesPath, Me.NetResourcesText, "resource file", Nothing)
            End If
        End If
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim projItem As VBProjectItem
        projItem = CType(obj, VBProjectItem)
        ' Orders items by FileName using the culture-sensitive String.CompareTo; obj must be a
        ' VBProjectItem or the cast throws.
        Return Me.FileName.CompareTo(projItem.FileName)
    End Function

    ''' <summary>
    ''' Type lookup with includeTypes = True; in C# mode public library types are searched as a last
    ''' resort. The result may be Nothing or a non-class symbol.
    ''' </summary>
    Public Function FindTypeSymbol(ByVal name As String, Optional ByVal context As VBSymbol = Nothing) As VBSymbol
        Dim rtn As VBSymbol = Me.FindSymbol(name, Nothing, True)
        If rtn Is Nothing AndAlso TranslateHelpers.UseCSharp Then
            Me.Project.PublicTypesInLibraries.TryGetValue(name, rtn, False)
        End If
        If rtn Is Nothing OrElse Not rtn.IsClass Then
            If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
        End If
        Return rtn
    End Function

    Public Function FindSymbol(ByVal name As String, ByVal context As VBSymbol, Optional ByVal includeTypes As Boolean = False, _
                               Optional ByVal parseContext As VBSymbol = Nothing, Optional ByVal nextToken As String = "") As VBSymbol
        ' This method attempts to qualify the name given the context. It returns Nothing if a matching symbol is not found.

        ' Context == Nothing: Find a public or private symbols with a given name defined in the current Project Item, also checking public symbols in other project items or project references
        '                     Public symbols are also searched in project references on request (optional paramter includeTypes).
        '                     Note that this function will return a symbol for a type only if its scope is public or when includeTypes = True.
        ' Context.Kind == SymbolKind.Project: Like above but find a public symbol defined in the project.
        ' Context = Reference to Project: Find the public symbols defined in the referenced project.
        ' Context = Project Item: Find the public symbols defined in the Project Item.

        Dim symb As VBSymbol = Nothing
        Dim prjitem As VBProjectItem
        Dim lbIndex As Integer

        ' first try to resolve the context
        lbIndex = name.LastIndexOf("."c)
        ' A dotted name resolves its qualifier first, with types allowed, and looks up only the
        ' last part in it; "A.B.C" recurses on "A.B", which in turn resolves "A".
        If lbIndex >= 0 Then
            ' declared as class.var
            Dim ctxName As String = name.Substring(0, lbIndex)
            context = Me.FindSymbol(ctxName, context, True)
            name = name.Substring(lbIndex + 1)
        End If

        ' is the symbol defined inside the current method?
        If Not includeTypes AndAlso Me.CanPeekSymbol Then
            ' Locals of the method on top of SymbolStack win over module-level names, but only for
            ' an unqualified lookup or one qualified by that same method.
            If context Is Nothing OrElse context Is Me.PeekSymbol Then
                Dim ctx As VBSymbol = Me.PeekSymbol
                If ctx.HasSymbols AndAlso ctx.Symbols.TryGetValue(name, symb, False) Then Return symb
            End If
        End If

        ' Note: if a data type is defined inside the current module, it remains preferred
        If context Is Nothing Then

            If includeTypes Then

                ' Any fixed-length string such as "String*20" maps to the single "String*"
                ' primitive entry.
                If name.StartsWith("String*") Then name = "String*"
                If VBSymbol.PrimitiveTypes.TryGetValue(name, symb) Then Return symb
                If Me.PrivateTypes.TryGetValue(name, symb, False) Then Return symb

                ' test public types defined in project
                If Me.Project.PublicTypes.TryGetValue(name, symb, False) Then Return symb

                ' test project name
                If EqualStrings(name, Me.Project.Name) Then Return Me.Project.Symbol

                ' test imported references and reference name
                For Each prjRef As VBProjectReference In Me.Project.ProjectReferences
                    ' A name equal to a reference's name, namespace or full .NET name returns the
                    ' reference symbol itself; a type found in a reference marks the reference as
                    ' used.
                    If IsAnyOf(name, prjRef.Name, prjRef.NamespaceName, prjRef.FullNetName) Then
                        ' if name == project, the member must be a type
                        Return prjRef.Symbol
                    ElseIf prjRef.TypeSymbols.TryGetValue(name, symb, False) Then
                        prjRef.Symbol.SetModifiers(SymbolModifiers.Referenced)
                        Return symb
                    End If
                Next
            Else
                ' test current module symbols
                If Me.PrivateSymbols.TryGetValue(name, symb, False) Then Return symb
                ' Value lookup order: this item's private and public symbols, form instances,
                ' DataEnvironment instances, public enum items, public module names, other
                ' modules' public symbols, referenced libraries, enum fallbacks, and finally a
                ' retry as a type.
                If Me.PublicSymbols.TryGetValue(name, symb, False) Then Return symb

                ' test form instances
                If Me.Project.FormInstances.TryGetValue(name, symb, False) Then Return symb

                ' test DataEnvironment instances
                If Me.Project.DataEnvironmentInstances.TryGetValue(name, symb) Then Return symb

                ' test public enum items
                If Me.Project.PublicEnumItems.TryGetValue(name, symb, False) Then Return symb

                ' test project types
                If Not includeTypes AndAlso Me.Project.PublicTypes.TryGetValue(name, symb, False) Then
                    ' public modules names 
                    If symb.Kind = SymbolKind.Module Then Return symb
                End If

                ' test public symbols defined in other project items
                For Each prjitem In Me.Project.ProjectItems
                    If prjitem IsNot Me AndAlso prjitem.Kind = ProjectItemKind.Module AndAlso _
                        prjitem.PublicSymbols.TryGetValue(name, symb, False) Then Return symb
                Next

                ' public symbols in project references have "weaker" scope
                For Each prjRef As VBProjectReference In Me.Project.ProjectReferences
                    If prjRef.PublicSymbols.TryGetValue(name, symb, False) Then
                        If symb.Kind = SymbolKind.EnumItem AndAlso nextToken = "." Then
                            ' in a symbol such as creatablePolynomial.Coeffs, creatablePolynomial is considered an enum
                            Continue For
                        Else
                            prjRef.Symbol.SetModifiers(SymbolModifiers.Referenced)
                            Return symb
                        End If
                    End If
                Next

                ' as fail-safe test for public enumerations and enumerators 
                For Each prjRef As VBProjectReference In Me.Project.ProjectReferences
                    If TryGetEnumSymbolInNetAssembly(prjRef, name, symb) Then Return symb
                Next

                ' Last resort retries the same name as a type, so a value lookup can still return
                ' a type symbol.
                Return Me.FindSymbol(name, context, True, Nothing, "")
            End If

        ElseIf context.Kind = SymbolKind.Enum Then

            ' test enum members
            If context.Symbols.TryGetValue(name, symb, False) Then Return symb

            ' access to a .NET assembly enumeration
            Dim enumPrjRef As VBProjectReference = Me.Project.GetProjectReferenceFromType(TryCast(context.Value, System.Type))
            ' For an enum coming from a .NET assembly, context.Value holds its System.Type, which
            ' identifies the reference to search.
            If TryGetEnumSymbolInNetAssembly(enumPrjRef, name, symb) Then Return symb

        ElseIf context.IsProjectItem Then

            ' Only public members are visible through another item; private ones are added when
            ' that item is also the one being parsed.
            prjitem = context.GetProjectItem(False)
            ' test public symbol in target class module
            If prjitem.PublicSymbols.TryGetValue(name, symb, False) Then Return symb

            ' if the target module is the same as the parse module, test also private symbols
            If context Is parseContext Then
                If prjitem.PrivateSymbols.TryGetValue(name, symb, False) Then Return symb
            End If

        Else

            'support names for control arrays
            If context.IsControlArray AndAlso IsAnyOf(name, "LBound", "UBound", "Count", "Item") Then
                ' Control arrays expose LBound, UBound, Count and Item as members of the array
                ' symbol.
                Return context.Symbols(name)
            End If

            ' For a user-defined control in C# mode, a class variable of that type first checks
            ' VB.UserControl members; otherwise the members of the context's type symbol are used.
            If context.NetType Is ExternalObjectsHelpers.DefaultUserControlType Then
                If TranslateHelpers.UseCSharp AndAlso context.Kind = SymbolKind.ClassVar Then
                    Dim userControl As VBSymbol = Me.FindSymbol("VB.UserControl", Nothing)
                    If userControl.Symbols(name) IsNot Nothing Then Return userControl.Symbols(name)
                End If

                ' .NET value used as symbol context
                Return context.TypeSymbol.Symbols(name)

            ElseIf context.Kind = SymbolKind.Component Then
                ' A component is looked up through its type symbol; when the type differs from the
                ' component, the search recurses with the type as context.
                Dim typeSymb As VBSymbol = context.EvalTypeSymbol(Me)
                If context IsNot typeSymb Then
                    If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
                    Return Me.FindSymbol(name, typeSymb)
                Else
                    Return typeSymb.Symbols(name)
                End If

            ElseIf context.IsKindOf(SymbolKind.ClassVar, SymbolKind.Component, SymbolKind.Function, SymbolKind.LocalVar, SymbolKind.Parameter, SymbolKind.Property, SymbolKind.TypeItem) Then
                ' the additional test to SymbolKind.Property allows referring to symbols defined inside the property
                Dim symb2 As VBSymbol = context.EvalAssumedTypeSymbol(Me)
                ' Variables, functions, parameters, properties and type fields are resolved
                ' through their assumed type, e.g. "obj.Name" searches the class obj is declared
                ' as.
                Return Me.FindSymbol(name, symb2)

            ElseIf context.Kind = SymbolKind.Form OrElse context.Kind = SymbolKind.UserControl OrElse _
                context.Kind = SymbolKind.DataEnvironment Then
                ' referencing the context-defined control
                Return context.Symbols(name)

            ElseIf context.Kind = SymbolKind.PrjReference Then
                ' this is the context for qualified reference
                Dim prjRef As VBProjectReference = CType(context.Value, VBProjectReference)
                ' A qualified reference such as "Lib.Member" marks the library as used even when
                ' the member is not found.
                prjRef.Symbol.SetModifiers(SymbolModifiers.Referenced)
                If includeTypes AndAlso prjRef.TypeSymbols.TryGetValue(name, symb, False) Then Return symb
                If prjRef.PublicSymbols.TryGetValue(name, symb, False) Then
                    ' An enum item followed by "." is a qualifier rather than a value, so the
                    ' search goes on to types and enum fallbacks.
                    If symb.Kind <> SymbolKind.EnumItem OrElse nextToken <> "." Then
                        Return symb
                    End If
                End If
                If Not includeTypes AndAlso prjRef.TypeSymbols.TryGetValue(name, symb, False) Then Return symb
                If TryGetEnumSymbolInNetAssembly(prjRef, name, symb) Then
                    Return symb
                End If

            ElseIf context.Kind = SymbolKind.Project Then
                ' reference to a public type defined in the project
                Dim prjDef As VBProject = CType(context.Value, VBProject)
                ' Falls back to this item's own project when the named project does not define the
                ' type.
                If prjDef.PublicTypes.TryGetValue(name, symb, False) Then Return symb
                ' and the fail safe solution (unqualified access to a type defined in another project item)
                Return Me.Project.PublicTypes(name)

            Else
                ' this names is the scope of an internal name
                ' check for invalid access to members defined in the project item
                If context.Symbols.TryGetValue(name, symb, False) Then Return symb
                ' this solves the "s.Format(...)" symbol
                ' (format defined in a string module that conflicts with a method in the string type (intrisic type alias)
                If VBSymbol.TypeSupportsLateBinding(context.Name) Then Return Nothing
            End If
        End If

        ' fail safe tests
        ' if it is the current project item, test Me.Size only if context is Nothing
        If IsAnyOf(name, "Size") Then
            ' On user-control items an unqualified or Me-qualified "Size" is retried as "Size6".
            If context Is Nothing OrElse context Is Me.Symbol Then
                If Me.RendersAsUserControl Then Return Me.FindSymbol(name & "6", context)
            End If
        End If

        ' symbol not found
        Return Nothing

    End Function

    ''' <summary>
    ''' Names already renamed for .NET are checked first in the RenamedSymbols of the context, or of
    ''' the item symbol when context is Nothing, before the ordinary lookup.
    ''' </summary>
    Public Function FindSymbolByNetName(ByVal name As String, ByVal context As VBSymbol, Optional ByVal includeTypes As Boolean = False, _
                               Optional ByVal parseContext As VBSymbol = Nothing, Optional ByVal nextToken As String = "") As VBSymbol

        Dim scope As VBSymbol
        If context IsNot Nothing Then scope = context Else scope = Me.Symbol

        Dim rtn As VBSymbol = Nothing
        If scope.RenamedSymbols.TryGetValue(name, rtn) Then Return rtn

        Return Me.FindSymbol(name, context, includeTypes, parseContext, nextToken)

    End Function

    ''' <summary>
    ''' For .NET assemblies, "Enum_Item" is split at the first underscore, e.g. "Colors_Dark_Red"
    ''' looks for item "Dark_Red" in enum "Colors"; names without "_" and non-.NET references return
    ''' False.
    ''' </summary>
    Private Function TryGetEnumSymbolInNetAssembly(ByVal prjRef As VBProjectReference, ByVal name As String, ByRef symbol As VBSymbol) As Boolean
        If prjRef IsNot Nothing AndAlso prjRef.IsNativeNetAssembly AndAlso name.Contains("_") Then
            ' as fail-save test for enumerations and enumerators
            Dim enumPart As String = name.Split("_"c)(0)
            Dim enumSymb As VBSymbol = prjRef.TypeSymbols(enumPart)
            If enumSymb IsNot Nothing AndAlso enumSymb.Kind = SymbolKind.Enum Then
                Dim itemName As String = name.Substring(enumPart.Length + 1)
                If enumSymb.Symbols.TryGetValue(itemName, symbol, False) Then Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Derives the event source from a handler name of the form "Source_Event", e.g. "cmdOK_Click"
    ''' with WithEvents source "cmdOK" returns "cmdOK" and sets eventName to "Click"; the prefix
    ''' test ignores case. Returns Nothing when no source matches.
    ''' </summary>
    Public Function FindEventSourceName(ByVal methodSymbol As VBSymbol, Optional ByRef eventName As String = Nothing, Optional ByVal includeControlArrays As Boolean = False) As String
        Dim sourceName As String
        If Not methodSymbol.Name.Contains("_") Then Return Nothing

        Dim symbolName As String = methodSymbol.Name.ToLower
        For Each kvp As KeyValuePair(Of String, VBSymbol) In Me.WithEventsSymbols
            sourceName = kvp.Key
            If symbolName.StartsWith(sourceName.ToLower + "_") Then
                eventName = methodSymbol.Name.Substring(sourceName.Length + 1)
                ' Function handlers belong to events with return values; RenameEvent may rename
                ' the event, and a Nothing result means the method is not treated as a handler.
                If methodSymbol.IsFunction() Then
                    ' event is of type ActiveX (with return value)
                    Dim typeName As String
                    Dim frmSymb As VBSymbol = Me.FindSymbol(sourceName, Nothing)
                    Dim frmTypeSymb As VBSymbol = frmSymb.EvalTypeSymbol(Me)

                    typeName = SpecialRulesManager.RenameEvent(frmTypeSymb, methodSymbol, eventName)
                    If typeName Is Nothing Then Return Nothing
                End If

                Dim symb As VBSymbol = kvp.Value.EvalTypeSymbol(Me)
                If symb Is Nothing Then
                    ' When a WithEvents entry has no type symbol and stands for a form, user
                    ' control or user document, the item's own symbol supplies the events.
                    If kvp.Value.Kind = SymbolKind.Form OrElse _
                        kvp.Value.Kind = SymbolKind.UserControl OrElse _
                        kvp.Value.Kind = SymbolKind.UserDocument Then
                        symb = Me.Symbol
                    End If
                End If
                If symb IsNot Nothing Then
                    Dim evtSymb As VBSymbol = symb.GetChildEventSymbol(eventName)
                    If evtSymb IsNot Nothing Then
                        ' A same-named event with different parameters is not a match, so the next
                        ' source is tried; on a match eventName takes the declared casing.
                        If Not methodSymbol.Parameters.IsEqual(evtSymb.Parameters, Me, True) Then Continue For
                        eventName = evtSymb.Name
                    End If
                End If
                Return sourceName
            End If
        Next

        ' Control-array handlers are matched by prefix only, without checking parameters.
        If includeControlArrays Then
            For Each kvp As KeyValuePair(Of String, List(Of VBComponent)) In Me.ControlArrays
                sourceName = kvp.Key
                If symbolName.StartsWith(sourceName.ToLower + "_") Then
                    eventName = methodSymbol.Name.Substring(sourceName.Length + 1)
                    Return sourceName
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Splits "IFace_Member" against implemented interfaces, e.g. "IShape_Draw" returns "IShape"
    ''' and sets interfaceMember to "Draw"; a method typed stdole.IEnumVariant maps to GetEnumerator
    ''' when the interface has one.
    ''' </summary>
    Public Function FindInterfaceName(ByVal methodSymbol As VBSymbol, Optional ByRef interfaceMember As String = Nothing) As String
        Dim ifaceName As String
        Dim iface As VBSymbol

        If Not methodSymbol.Name.Contains("_") Then Return Nothing

        Dim symbolName As String = methodSymbol.Name.ToLower
        For Each interfaceName As String In Me.ImplementedInterfaces
            iface = FindSymbol(interfaceName, Nothing, True)
            If iface Is Nothing Then Continue For

            ifaceName = iface.Name
            If symbolName.StartsWith(ifaceName.ToLower + "_") Then
                interfaceMember = methodSymbol.Name.Substring(ifaceName.Length + 1)
                If iface.Symbols(interfaceMember) IsNot Nothing Then
                    Return ifaceName
                ElseIf EqualStrings(methodSymbol.TypeName, "stdole.IEnumVariant") AndAlso iface.Symbols("GetEnumerator") IsNot Nothing Then
                    interfaceMember = "GetEnumerator"
                    Return ifaceName
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Private symbols are checked before public ones, and only Sub symbols count; a Function of
    ''' that name gives False.
    ''' </summary>
    Public Function IsMethodDefined(ByVal methodName As String) As Boolean
        Dim symb As VBSymbol = Nothing
        Me.PrivateSymbols.TryGetValue(methodName, symb, False)
        If symb Is Nothing Then Me.PublicSymbols.TryGetValue(methodName, symb, False)
        Return symb IsNot Nothing AndAlso symb.Kind = SymbolKind.Sub
    End Function

    ''' <summary>
    ''' Reads VB_MemberFlags, or VB_VarMemberFlags for class variables, from the attributes; the
    ''' value is hexadecimal, so "40" gives 64, and missing or non-hex values give 0.
    ''' </summary>
    Public Function GetMemberFlagsValue(ByVal symbol As VBSymbol) As Integer
        Dim flags As String = Nothing
        Dim key As String

        If symbol.Kind = SymbolKind.ClassVar Then
            ' static variables are defined with this tag
            key = symbol.Name + ".VB_VarMemberFlags"
        Else
            key = symbol.Name + ".VB_MemberFlags"
        End If

        ' contrary to other attributes, this value is stored in hex format
        If Me.Attributes.TryGetValue(key, flags) AndAlso Regex.IsMatch(flags, "^[A-Fa-f0-9]+$") Then
            Return System.Convert.ToInt32(flags, 16)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns the index of the next statement after statIndex that would run, or statIndex when
    ''' none is found. Example: after "GoTo L" come "Else", "a = 1", "End If", "b = 2"; Else starts
    ''' skipping (depth 1), "a = 1" is skipped, End If returns to depth 0, and the index of "b = 2"
    ''' is returned.
    ''' </summary>
    Public Function FindNextExecutableStatementIndex(ByVal statIndex As Integer, ByVal insideSingleLineIf As Boolean, ByVal labelsAreExecutable As Boolean, _
                                                     Optional ByRef foundNonEmptyStatements As Boolean = False) As Integer

        ' This method returns Index for the first non label/commented out statement find starting with the specified statIndex.
        Dim depth As Integer = 0
        ' When starting inside a single-line If, depth level 0 is remembered so the end of the
        ' physical line resets the skip state.
        Dim singleLineIf As Integer = IIF(insideSingleLineIf, 0, -1)
        Dim statement As VBStatement
        Dim keyword As String
        Dim statIsEmpty As Boolean
        foundNonEmptyStatements = False
        For i As Integer = statIndex + 1 To Statements.Count - 1
            statement = Statements(i)
            keyword = statement.Keyword
            statIsEmpty = statement.IsRemarkOrEmpty(True)

            If Not statIsEmpty Then

                ' On Error lines are skipped as if empty.
                If keyword = "on error" Then
                    ' ignore error delimiters
                ElseIf keyword = "label§" Then
                    If labelsAreExecutable Then Return i
                ElseIf depth = 0 AndAlso IsAnyOf(keyword, "elseif", "else", "case", "case else") Then
                    ' skip until next stament
                    depth += 1
                ElseIf depth > 0 AndAlso IsAnyOf(keyword, "if", "select case") Then
                    depth += 1
                ElseIf depth > 0 AndAlso IsAnyOf(keyword, "if§") Then
                    ' A single-line If met while skipping records the current depth, restored when
                    ' its physical line ends.
                    If singleLineIf < 0 Then singleLineIf = depth
                ElseIf IsAnyOf(keyword, "end if", "end select") Then
                    If depth > 0 Then depth -= 1
                ElseIf depth = 0 Then
                    Return i
                End If
            End If

            If singleLineIf >= 0 AndAlso statement.Delimiter = vbCrLf Then
                ' close any pending single line if
                depth = singleLineIf
                singleLineIf = -1
            End If

            ' Reports whether any non-empty statement, skipped or not, was passed before the
            ' result.
            If Not statIsEmpty Then foundNonEmptyStatements = True
        Next

        ' return the starting index
        Return statIndex
    End Function

    ''' <summary>
    ''' Creates the VBProcedure for a method on first request, so later calls share the same object.
    ''' </summary>
    Public Function GetProcInfo(ByVal methodSymbol As VBSymbol) As VBProcedure
        Dim proc As VBProcedure = Nothing
        If Not Me.ProcInfos.TryGetValue(methodSymbol, proc) Then
            proc = New VBProcedure
            Me.ProcInfos.Add(methodSymbol, proc)
        End If
        Return proc
    End Function

    ''' <summary>
    ''' Called once per statement in order; keeps CodeBlockStack and the method's VBProcedure in
    ''' step with block openers, closers and exits. A method header reads PeekSymbol, so the method
    ''' symbol must be pushed first.
    ''' </summary>
    Public Sub UpdateCodeBlockStack(ByVal statements As List(Of VBStatement), ByVal statIndex As Integer, _
                                    ByVal parentSymbol As VBSymbol, ByVal parsing As Boolean)

        Dim statement As VBStatement = statements(statIndex)
        Dim keyword As String = statement.Keyword
        Dim procInfo As VBProcedure

        Select Case keyword
            Case "sub", "function", "property get", "property let", "property set"
                Me.CodeBlockStack.Clear()
                procInfo = Me.GetProcInfo(Me.PeekSymbol)
                procInfo.StatIndex = statIndex
                procInfo.ProjectItem = Me
                procInfo.OpenLabel = Nothing
                procInfo.InsideMethodBody = True
                Me.InsideSingleLineIf = False
            Case "if"
                CodeBlockStack.Push("end if")
            Case "if§"
                ' Several single-line Ifs on one line, such as "If a Then If b Then x", push only
                ' one "end if§" marker.
                If CodeBlockStack.Count = 0 OrElse CodeBlockStack.Peek <> "end if§" Then CodeBlockStack.Push("end if§")
                InsideSingleLineIf = True
            Case "select case"
                Me.CodeBlockStack.Push("end select")
            Case "for", "for each"
                Me.CodeBlockStack.Push("next")
            Case "do", "do while", "do until"
                Me.CodeBlockStack.Push("loop")
            Case "while"
                Me.CodeBlockStack.Push("wend")
            Case "loop while", "loop until"
                ' no need of popping "do" code block
                keyword = "loop"
            Case "exit sub", "exit function", "exit property", "end sub", "end function", "end property"
                procInfo = Me.GetProcInfo(parentSymbol)
                ' An exit or end of method closes any open label block, which then can no longer
                ' become a separate method.
                If procInfo.OpenLabel IsNot Nothing Then procInfo.OpenLabel.CanBeConvertedToMethod = False
                procInfo.OpenLabel = Nothing
                If Me.CodeBlockStack.Count = 0 Then
                    procInfo.InsideMethodBody = False
                End If
            ' A top-level Return ends the label block; during parsing, the label's parameter list
            ' is built from the statements up to the one before this Return.
            Case "return"
                ' parameters for labels must be discovered when hitting first return statement (during parsing)
                If Me.CodeBlockStack.Count = 0 Then
                    procInfo = Me.GetProcInfo(parentSymbol)
                    procInfo.InsideMethodBody = False
                    If procInfo.OpenLabel IsNot Nothing Then
                        If parsing Then
                            procInfo.OpenLabel.CreateParameterList(statements, statIndex - 1, parentSymbol)
                        End If
                        procInfo.OpenLabel = Nothing
                    End If
                End If
        End Select

        ' consider statement as candidate for splitting subs only if they are not part of a multi-statement line
        ' currently, we are looking for explicit "goto" and "error" statements followed by VB code, but things like
        ' if x then a else b
        ' are not correctly handled.
        If statement.IsRemarkOrEmpty(False) Then
            ' do not update any property
        ElseIf CodeBlockStack.Count = 0 AndAlso IsAnyOf(keyword, "goto", "return", "exit sub", "exit function", "exit property", "end") Then
            ' Only an unconditional top-level jump or exit marks what follows as a candidate for a
            ' separate method.
            Me.CandidateForSeparateMethod = True
        Else
            Me.CandidateForSeparateMethod = False
        End If

        ' A closer is popped only when it equals the top entry, so a mismatched closer leaves the
        ' stack unchanged.
        If Me.CodeBlockStack.Count > 0 AndAlso Me.CodeBlockStack.Peek = keyword Then Me.CodeBlockStack.Pop()

        ' close any pending single line if
        If InsideSingleLineIf AndAlso statement.Delimiter = vbCrLf Then
            ' At the end of a physical line, everything up to and including "end if§" is popped,
            ' closing blocks opened on that line.
            Do
                If CodeBlockStack.Count = 0 Then Exit Do
                keyword = CodeBlockStack.Pop
                If keyword = "end if§" Then Exit Do
            Loop
            InsideSingleLineIf = False
        ElseIf keyword = "next" Then
            ' "Next k, j" closes two loops: the first entry was popped just above, and one extra
            ' pop is done per additional variable.
            Dim nextVars() As String = statement.CodeText.Split(","c)
            For i As Integer = 2 To nextVars.Length
                ' handle a Next statement that closes more than one For loop, e.g.
                ' Next k, j
                CodeBlockStack.Pop()
            Next
        End If

    End Sub

    Public Function MustPreserveCompatibility() As Boolean
        Return Me.Project.MustPreserveCompatibility AndAlso Me.IsPublicClass
    End Function

    ''' <summary>
    ''' Rewrites FileText with enter and exit trace calls for every method; insertAppTrace is
    ''' cleared once the AppTrace definition has been placed in a module, so only one module
    ''' receives it.
    ''' </summary>
    Public Sub InsertTraceCode(ByRef insertAppTrace As Boolean)

        Try
            ' disable pragma processing while parsing again the source code
            VBPragma.PragmasAreDisabled = True
            ' reprocess the parsing phase to restore the valid source code line numbers
            ' and skip expression processing, which isn't necessary for this operation
            If Me.Statements.Count = 0 Then ParseStatements()
        Finally
            VBPragma.PragmasAreDisabled = False
        End Try

        Dim appTraceDef As String = OutputCode.FormatCode("Public §0 As New VB6AppTrace§n§n", APPTRACE_NAME)

        Dim symbolList As New List(Of VBSymbol)
        For Each stat As VBStatement In Me.Statements
            Select Case stat.Keyword
                Case "sub", "function", "property get", "property let", "property set"
                    symbolList.Add(stat.Symbols(0))
            End Select
        Next

        ' A file without methods gets only the AppTrace definition appended, and only if it is a
        ' module.
        If symbolList.Count = 0 Then
            If insertAppTrace AndAlso Kind = ProjectItemKind.Module Then
                Me.FileText &= appTraceDef
                insertAppTrace = False
            End If
            Return
        End If

        ' Statement StartIndex values are offsets into SourceCode; adding this length difference
        ' gives positions in FileText.
        Dim commentStackLen As Integer = Me.FileText.Length - Me.SourceCode.Length
        Dim lines() As String = SplitLines(Me.FileText)
        Dim lineIndex As Integer = lines.Length - 1
        Dim insertPos As Integer = 0
        Dim symbolIndex As Integer = symbolList.Count - 1
        Dim currentSymbol As VBSymbol = symbolList(symbolIndex)

        Dim sb As New StringBuilder(Me.FileText)
        Dim lastValidText As String = Nothing
        Dim code As String

        ' Works from the last statement backwards, so each insertion shifts only text that has
        ' already been processed.
        For statIndex As Integer = Me.Statements.Count - 1 To 0 Step -1
            Dim statement As VBStatement = Me.Statements(statIndex)
            Dim keyword As String = statement.Keyword
            code = ""
            Dim rowCount As Integer = 0

            ' Snapshot taken at each line-ending statement, used to undo insertions when a
            ' RaiseEvent shares the line.
            If statement.Delimiter = vbCrLf Then lastValidText = sb.ToString

            Select Case keyword
                Case "end sub", "end function", "end property"
                    ' Exit calls also pass the return value, since GetMethodParameterNames is
                    ' asked to include it.
                    code = OutputCode.FormatCode( _
                           "§t§0.ExitMethod trace_§1§n", _
                           APPTRACE_NAME, Me.GetMethodParameterNames(currentSymbol, True, True))
                Case "exit sub", "exit function", "exit property"
                    ' Inserted inline before the Exit statement with ": ", e.g.
                    ' "AppTrace.ExitMethod trace_, x: Exit Sub".
                    code = OutputCode.FormatCode( _
                           "§0.ExitMethod trace_§1: ", _
                           APPTRACE_NAME, Me.GetMethodParameterNames(currentSymbol, True, True))
                Case "sub", "function", "property get", "property let", "property set"
                    Dim propName As String = ""
                    If statement.Keyword.StartsWith("property") Then
                        propName = statement.Keyword.Substring("property".Length + 1) & "_"
                    End If
                    ' The traced name joins item, property kind and method, e.g. Property Get
                    ' Value in Class1 gives "Class1.get_Value".
                    code = OutputCode.FormatCode( _
                           "§tDim §0 As VB6MethodTrace: Set §0 = §1.EnterMethod(""§2.§3§4"" §5)§n§n", _
                           TRACE_NAME, APPTRACE_NAME, Me.Name, propName, currentSymbol.Name, Me.GetMethodParameterNames(currentSymbol, True, False))

                    Dim index As Integer = statement.Text.IndexOf("("c)
                    If index > 0 Then
                        Dim subText As String = statement.Text.Substring(0, index + 1)
                        ' consider trace code to be inserted above attribute and doc statement
                        Do While lineIndex > 0
                            Dim line As String = lines(lineIndex)
                            lineIndex -= 1
                            If line.StartsWith(subText) Then Exit Do
                            If line.StartsWith("Attribute ") Then rowCount += line.Length + 2
                        Loop
                    End If

                    ' prepare generation of code for next statement
                    statement = Me.Statements(statIndex + 1)
                    ' The enter code goes before the first body statement, or the one after it
                    ' when the header line holds a second statement.
                    If Me.Statements(statIndex).Delimiter <> vbCrLf Then
                        statement = Me.Statements(statIndex + 2)
                    End If

                    ' Moving backwards, the method whose header was just handled is done, and
                    ' currentSymbol becomes the previous method.
                    symbolIndex -= 1
                    If symbolIndex >= 0 Then
                        currentSymbol = symbolList(symbolIndex)
                    End If

                Case "raiseevent"
                    If statement.Delimiter <> vbCrLf Then
                        ' Drops every trace insertion made on this physical line since the
                        ' snapshot.
                        sb = New StringBuilder(lastValidText) ' reset to statement start
                    End If
            End Select

            If code.Length > 0 Then
                sb.Insert(commentStackLen - insertPos + statement.StartIndex, code)
                ' Once the first method in the file has been handled, the AppTrace definition is
                ' placed before its header.
                If symbolIndex < 0 Then
                    ' we have processed all the methods of the project item
                    ' the trace module must be defined at this point
                    If insertAppTrace AndAlso Me.Kind = ProjectItemKind.Module Then
                        sb.Insert(commentStackLen - insertPos + Me.Statements(statIndex).StartIndex, appTraceDef)
                        insertAppTrace = False
                    End If
                End If
                insertPos += rowCount
            End If
        Next

        Me.FileText = sb.ToString
        ' Set directly as well because the setter does not flag text that is unchanged.
        Me.m_IsModified = True

    End Sub

    ''' <summary>
    ''' Returns a list with a leading comma of the scalar, non-array parameter names, plus the
    ''' method name for scalar functions and property gets when asked, e.g. ", a, Sum".
    ''' </summary>
    Private Function GetMethodParameterNames(ByVal method As VBSymbol, ByVal includeByval As Boolean, ByVal includeReturnValue As Boolean) As String
        Dim sb As New StringBuilder
        For Each parameter As VBSymbol In method.Parameters
            If parameter.IsScalar(True) Then
                ' excludes arrays, structs, etc
                If Not parameter.IsArray Then
                    sb.Append(", " & parameter.Name)
                    If parameter.IsArray() Then sb.Append("()")
                End If
            End If
        Next
        If includeReturnValue AndAlso method.IsKindOf(SymbolKind.Function, SymbolKind.PropertyGet) AndAlso method.IsScalar(True) AndAlso Not method.IsArray Then
            sb.Append(", " & method.Name)
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Removes trace declarations outside comments, calls to ExitMethod, Init, Trace or Enabled
    ''' with their ": " or line break, and the AppTrace definition; a call in mid-line keeps its
    ''' leading whitespace through the spc group, e.g. "If x Then AppTrace.ExitMethod trace_: Exit
    ''' Sub" becomes "If x Then Exit Sub".
    ''' </summary>
    Public Sub RemoveTraceCode()
        ' any block containing an occurrence of " trace_" is eligible for removal
        Dim pattern As String = OutputCode.FormatCode( _
            "(?<!('|REM\b)[ \t]*)([ \t]*Dim §0 As VB6MethodTrace.+?\r\n(\r\n)?)|" + _
            "(?<=\r\n)[ \t]*(§1\.(ExitMethod|Init|Trace|Enabled)\b.+?(: |\r\n))|" + _
            "(?<spc>[ \t]*)(§1\.(ExitMethod|Init|Trace|Enabled)\b.+?(: |\r\n))|" + _
            "(\bPublic §1 As New VB6AppTrace\r\n(\r\n)?)", _
            TRACE_NAME, APPTRACE_NAME)
        Dim re As New Regex(pattern, RegexOptions.IgnoreCase)
        Me.FileText = re.Replace(Me.FileText, "${spc}")
    End Sub

    ''' <summary>
    ''' The first registration of a name stores 1 and each later one increments it.
    ''' </summary>
    Friend Sub RegisterStaticVariable(ByVal symb As VBSymbol)
        If Not Me.LocalStaticVariables.ContainsKey(symb.Name) Then
            Me.LocalStaticVariables.Add(symb.Name, 1)
        Else
            Me.LocalStaticVariables(symb.Name) += 1
        End If
    End Sub


End Class
