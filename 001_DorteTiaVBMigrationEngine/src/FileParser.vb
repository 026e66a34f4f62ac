Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

Public Class FileParser

    ''' <summary>
    ''' Type name that ParseSymbol turns into String with the ByrefString modifier.
    ''' </summary>
    Public VB6ByrefStringName As String = "VB6ByrefString"

    'associations between VBProjectItem and related parser
    Public ReadOnly ProjectItem As VBProjectItem
    Public ReadOnly Project As VBProject
    Public ReadOnly Solution As VBSolution

    'contains statements that haven't been assigned to a statement list yet
    Private PendingStatements As List(Of VBStatement) = New List(Of VBStatement)()
    'the last processed statement
    Private LRUStatement As VBStatement

    'the statement list the last processed statement was added to
    Private LRUStatements As List(Of VBStatement)

    'Index pointing to a position inside the Statements collection where variables can be added
    Private LocalVariablesIndex As Integer = -1
    'Nesting level of code blocks. A value greater than 0 implies a LocalVariablesIndex other than -1
    Private BlockNestingLevel As Integer = 0
    'Keeps track of a block variable declaration that isn't followed by a line break
    Private LastStatementWasBlockVariableWithoutCRLF As Boolean = False

    Private ParseMode As MigrationMode = MigrationMode.On
    ''' <summary>
    ''' Counts the statements still under ParseMode; -1 or 0 means no countdown.
    ''' </summary>
    Private ParseModeScope As Integer = -1

    ''' <summary>
    ''' Used to track the resolution of nested #if-#else-#end if directives
    ''' </summary>
    Private CompilerIfStack As New Stack(Of IfState)

#Region " Initialization and entry point "

    ''' <summary>
    ''' Creates a FileParser instance for the specified ProjectItem
    ''' </summary>
    Public Sub New(ByVal projectItem As VBProjectItem)
        Me.ProjectItem = projectItem
        Me.Project = projectItem.Project
        Me.Solution = Me.Project.Solution

        'set the "Variant" data type to each implicit type
        For i As Integer = 0 To projectItem.ImplicitTypes.Length - 1
            ' Every letter starts as Variant for each file, until Def statements in the file
            ' change it.
            projectItem.ImplicitTypes(i) = "Variant"
        Next

        ' Base level for code outside any #If. Statements are migrated only while the top of this
        ' stack is True.
        CompilerIfStack.Push(IfState.True)
    End Sub

    ''' <summary> Parses the content of the file </summary>
    Public Sub Parse()
        Dim pattern As String
        Dim fileText As String = ProjectItem.FileText

        'pre-process source code according to local preprocess pragmas
        fileText = PreProcessCode(fileText, True)

        'first pass: read file header
        Dim charPos As Integer = 0
        Select Case ProjectItem.Kind
            Case ProjectItemKind.Class
                ' The "§" in this name is what the check after the attribute loop looks for. If
                ' VB_Name never replaced it, CandidateName is used, or the item is logged as
                ' unnamed.
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.Class, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Public
                charPos = ParseClassHeader(fileText)
            Case ProjectItemKind.Form, ProjectItemKind.MDIForm
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.Form, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Friend
                ' These defaults are set before the attribute loop, so a member with VB_UserMemId
                ' = 0 overrides them.
                ProjectItem.DefaultMemberName = "Count"
                charPos = ParseFormHeader(fileText)
                CreateComponentSymbols()
            Case ProjectItemKind.Module
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.Module, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Friend
            Case ProjectItemKind.UserControl
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.UserControl, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Public
                ProjectItem.DefaultMemberName = "Extender"
                charPos = ParseFormHeader(fileText)
                CreateComponentSymbols()
            Case ProjectItemKind.DataEnvironment
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.DataEnvironment, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Public
                charPos = ParseDataEnvironmentHeader(fileText)
                CreateDataEnvironmentComponentSymbols()
            Case ProjectItemKind.PropertyPage
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.PropertyPage, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Public
                charPos = ParseFormHeader(fileText)
                CreateComponentSymbols()
            Case ProjectItemKind.UserDocument
                ProjectItem.Symbol = New VBSymbol("tempname§", Nothing, Project.Symbol, SymbolKind.UserDocument, SymbolScope.None, SymbolModifiers.None, Nothing)
                ProjectItem.Symbol.Scope = SymbolScope.Public
                charPos = ParseFormHeader(fileText)
                CreateComponentSymbols()
            Case Else
                ProjectItem.Symbol = New VBSymbol(Nothing, Nothing, Project.Symbol, SymbolKind.Unknown, SymbolScope.None, SymbolModifiers.None, Nothing)
        End Select
        ' The item symbol refers back to its project item. The header parsers return the offset
        ' where code begins; kinds without a header start at 0.
        ProjectItem.Symbol.Value = ProjectItem

        'header has been parsed up to this point
        Dim code As String = fileText.Substring(charPos)

        '2nd pre-processing step applies always
        code = PreProcessCode(code, False)

        'read Attributes specified in form body
        pattern = "(?<=^|\n)attribute\s+(?<attrname>[^ =]+)\s*=\s*""?(?<attrvalue>.+?)""?\s*\r?\n"
        Dim key As String
        Dim value As String
        ' Attribute lines start a line and end with a line break. Surrounding quotes are dropped
        ' and doubled quotes collapse, so Attribute VB_Description = "Say ""hi""" yields the value
        ' Say "hi". The same pattern later removes these lines from SourceCode, so statement
        ' offsets refer to the text without them.
        For Each m As Match In Regex.Matches(code, pattern, RegexOptions.IgnoreCase)
            key = m.Groups("attrname").Value
            value = m.Groups("attrvalue").Value.Replace("""""", """")

            ' Attributes keeps the first value of a repeated key, but the checks below still run
            ' for every occurrence.
            If key.IsAnyOf("VB_Ext_KEY") Then
                'do not save this attribute
            ElseIf Not Me.ProjectItem.Attributes.ContainsKey(key) Then
                'save this attribute
                Me.ProjectItem.Attributes.Add(key, value)
            End If

            ' Key comparisons below are case-sensitive; only the VB_Exposed value is compared
            ' without case. A member attribute carries the member name before the dot.
            ' "Item.VB_UserMemId = 0" makes Item the default member, and a value of -4 marks the
            ' enumerator member.
            If key = "VB_Name" Then
                ProjectItem.Name = value
                ProjectItem.Symbol.Name = value
            ElseIf key = "VB_Exposed" AndAlso value.ToLower() = "false" Then
                'the only case we're interested about is "False" for modules
                ProjectItem.Symbol.Scope = SymbolScope.Friend
            ElseIf key.EndsWithAnyOf(".VB_VarUserMemId", ".VB_UserMemId") AndAlso
                value = "0" Then
                'this is the default property of this class/form/document/usercontrol
                ProjectItem.DefaultMemberName = key.Split("."c)(0)
            ElseIf key.EndsWith(".VB_UserMemId") AndAlso value = "-4" Then
                'this is an enumerator member
                ProjectItem.NewEnumMember = key.Split("."c)(0)
            End If
        Next

        'strip Attributes from source code
        ProjectItem.SourceCode = Regex.Replace(code, pattern, "", RegexOptions.IgnoreCase)

        'if form name is unknown, try a default for it
        If String.IsNullOrEmpty(ProjectItem.Symbol.Name) OrElse ProjectItem.Symbol.Name.Contains("§") Then
            If Not String.IsNullOrEmpty(ProjectItem.CandidateName) Then
                ProjectItem.Symbol.Name = ProjectItem.CandidateName
                Solution.LogInfo("Name '§0' assumed for file §1.", ProjectItem.Symbol.Name, ProjectItem.FileName)
            Else
                Solution.LogException(ParserMessageCategory.ParsingError, "Project item name not found for file §0.", ProjectItem.FileName)
            End If
        End If

        'set correct modifier for global classes
        If ProjectItem.GetInstancingProperty().StartsWith("Global") Then
            ' GlobalMultiUse and GlobalSingleUse both start with "Global".
            ProjectItem.Symbol.SetModifiers(SymbolModifiers.GlobalClass)
        End If

        'finalize the setup of MTS-enabled classes
        If ProjectItem.Kind = ProjectItemKind.Class Then
            ' A class without MTSTransactionMode gets "0", which maps to NotSupported. An unknown
            ' value is logged and MtsTransactionMode is left unchanged.
            Dim mode As String = ProjectItem.Component.GetPropertyValue("MTSTransactionMode", "0")
            Select Case mode
                Case "0"
                    ProjectItem.MtsTransactionMode = EnterpriseServices.TransactionOption.NotSupported
                Case "1"
                    ProjectItem.MtsTransactionMode = EnterpriseServices.TransactionOption.Disabled
                Case "2"
                    ProjectItem.MtsTransactionMode = EnterpriseServices.TransactionOption.Required
                Case "3"
                    ProjectItem.MtsTransactionMode = EnterpriseServices.TransactionOption.Supported
                Case "4"
                    ProjectItem.MtsTransactionMode = EnterpriseServices.TransactionOption.RequiresNew
                Case Else
                    Solution.LogException(ParserMessageCategory.ParsingError, "Unknown MTSTransactionMode attribute: §0", mode)
            End Select
            If ProjectItem.IsMtsClass Then Project.IsComPlusApplication = True
        End If

        'all attributes have been parsed, notify extenders
        ExtenderManager.Notify(OperationType.ProjectItemParsed, Solution, Project, ProjectItem, Nothing, Nothing, Nothing)

        ' Must run before ParseSourceCode, because #Const statements in the body are appended to
        ' the same collection after these. Extenders notified above see names and attributes but
        ' no code symbols yet.
        InitializeCompilerConstants()

        ParseSourceCode()

        ' Runs last because it walks the symbols created while parsing the code.
        UpdateLookupCollections()
    End Sub

    ''' <summary> Pre-processes code according to "preprocess" pragmas </summary>
    ''' <param name="isHiddenCode">processes declarations placed in the VB6 hidden code block</param>
    Private Function PreProcessCode(text As String, isHiddenCode As Boolean) As String

        If VBPragma.PragmasAreDisabled Then Return text

        If Not DebugHelpers.DisabledPragmasRegex.IsMatch("preprocess") Then
            'process preprocess pragmas
            Dim pragmas As New List(Of VBPragma)()
            Dim pragmaRegex As String = "(?<=\n[ \t]*)" & VBPragma.Prefix & "\s*preprocess.+?\r?\n"
            For Each m As Match In Regex.Matches(text, pragmaRegex, RegexOptions.IgnoreCase)
                Dim p As New VBPragma(m.Value, Nothing)
                If p.IsValid Then pragmas.Add(p)
            Next

            'preprocess this code block
            For Each p As VBPragma In pragmas
                If isHiddenCode = p.GetBooleanArgument(3) Then
                    text = TranslateHelpers.ProcessCode(text, p)
                End If
            Next

            'pre-process code before parsing
            text = Project.PreProcessCode(text, isHiddenCode)
        End If


        'perform "parsereplace" replacements
        If Not DebugHelpers.DisabledPragmasRegex.IsMatch("parsereplace") Then
            'replace the line that follows the pragma with the pragma's code
            Dim parseReplaceRegex As String = "(?<=\n[ \t]*)" & VBPragma.Prefix & "\s*parsereplace(?<newcode>.+?)\r?\n(?<oldcode>.+?)\r?\n"
            text = Regex.Replace(text, parseReplaceRegex, "${newcode}" & vbCrLf, RegexOptions.IgnoreCase)
        End If

        Return text
    End Function

    ''' <summary>Adds the three default compiler constants and those defined in the project</summary>
    Private Sub InitializeCompilerConstants()
        ' The three defaults come first; the project's CondComp constants follow them.
        ProjectItem.CompilerConstants.Add(New VBSymbol("WIN16", SymbolKind.CompilerConst, "0", Nothing))
        ProjectItem.CompilerConstants.Add(New VBSymbol("WIN32", SymbolKind.CompilerConst, "1", Nothing))
        ProjectItem.CompilerConstants.Add(New VBSymbol("VBC_VER", SymbolKind.CompilerConst, "8", Nothing))

        ' CondComp holds "NAME = value" pairs separated by colons, so "DEBUGMODE = 1 : LEVEL = 2"
        ' adds two constants. Parts without exactly one "=" are skipped, so an empty property adds
        ' nothing.
        Dim condComp As String = Project.GetProperty("CondComp", "")
        For Each part As String In condComp.Split(":"c)
            Dim tokens() As String = part.Split("="c)
            If tokens.Length = 2 Then
                Dim name As String = tokens(0).Trim()
                Dim value As String = tokens(1).Trim()
                ProjectItem.CompilerConstants.Add(New VBSymbol(name, SymbolKind.CompilerConst, value, Nothing))
            End If
        Next
    End Sub

#End Region

#Region " Header parsing "

    ''' <summary>
    ''' Returns the character offset just past the End line of the class header. Each line is
    ''' counted with a two-character line break. For example, "VERSION 1.0 CLASS" (17) and "BEGIN"
    ''' (5) give 17 + 5 + 4 = 26 before the first property. A wrong first line is logged and parsing
    ''' continues.
    ''' </summary>
    Private Function ParseClassHeader(fileText As String) As Integer
        Dim charPos As Integer

        'parse the header
        Dim sourceText As New LineSplitter(fileText)
        Dim firstLine As String = sourceText(0)
        If firstLine.ToUpper() <> "VERSION 1.0 CLASS" OrElse sourceText(1).ToUpper() <> "BEGIN" Then
            Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format: §0", firstLine)
        End If

        'the class properties are the lines between the header and the End line
        charPos = firstLine.Length + sourceText(1).Length + 4
        For i As Integer = 2 To sourceText.Length - 1
            charPos += sourceText(i).Length + 2
            If sourceText(i).EqualStrings("End") Then
                Return charPos
            Else
                'the lines we are interested in
                Dim pattern As String = "(?<name>\S+)\s*=\s*(?<value>\S+)"
                ' Name and value are single non-blank runs. "MultiUse = -1  'True" therefore
                ' stores MultiUse = "-1" and drops the trailing comment.
                Dim m As Match = Regex.Match(sourceText(i), pattern)
                If Not m.Success Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format: §0", sourceText(i))
                End If
                Dim propName As String = m.Groups("name").Value
                Dim propValue As String = m.Groups("value").Value
                ProjectItem.Component.Properties.Add(propName, propValue)
            End If
        Next

        'if got thru, it means the header is incorrectly formed
        Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format")
    End Function

    ''' <summary>
    ''' Returns the offset just past the End that closes the outermost Begin. Begin and End nest
    ''' components, while BeginProperty and EndProperty only build dotted prefixes for property
    ''' names.
    ''' </summary>
    Private Function ParseFormHeader(fileText As String) As Integer
        Dim charPos As Integer

        'parse the header
        Dim sourceText As New LineSplitter(fileText)
        Dim componentStack As New Stack(Of VBComponent)()

        charPos = 0
        Dim nameStack As New Stack(Of String)()
        ' The empty root prefix is never popped (see EndProperty), so Peek always has a value.
        nameStack.Push("")

        ' One MenuStrip component collects all top-level menu items. It joins the form's children
        ' only when the first top-level menu is found, so a form without menus gets no strip.
        Dim menustip As New VBComponent("MenuStrip1", "VB.MainMenu")

        For i As Integer = 0 To sourceText.Length - 1
            ' Two characters are added per line, for CRLF, counted before trimming. Blank lines
            ' and skipped lines still advance the offset.
            charPos += sourceText(i).Length + 2
            Dim line As String = sourceText(i).Trim()
            Dim tokens As String() = Regex.Split(line, "\s+")
            If i = 0 Then
                'first line must be the version line
                If line.ToUpper() <> "VERSION 5.00" Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format: §0", line)
                End If

            ElseIf line.Length = 0 Then
                'an empty line should not affect the parse status
                Continue For
            ElseIf componentStack.Count = 0 AndAlso tokens(0) = "Object" Then
                'this is a reference to an external control
                Continue For
            ElseIf tokens(0) = "Begin" Then
                If tokens.Length <> 3 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid Begin delimiter in form header: §0", line)
                End If
                ' For "Begin VB.CommandButton Command1", the name is tokens(2) and the type is
                ' tokens(1).
                Dim comp As New VBComponent(tokens(2), tokens(1))
                If componentStack.Count = 0 Then
                    'this is the highest level container (i.e. the outermost form control)
                    ProjectItem.Component = comp
                    'the menu is represented by a separate component
                    menustip.Container = comp
                ElseIf componentStack.Count = 1 AndAlso comp.IsMenuItem Then
                    'this is a top-level menuitem; add the MenuStrip before
                    If menustip.Components.Count = 0 Then ProjectItem.Component.Components.Add(menustip)
                    menustip.Components.Add(comp)
                Else
                    ' Nested menus and all other controls become children of the enclosing
                    ' component.
                    componentStack.Peek().Components.Add(comp)
                    comp.Container = componentStack.Peek()
                End If
                componentStack.Push(comp)
            ElseIf componentStack.Count = 0 Then
                'if got thru, it means the header is incorrectly formed
                Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format: §0", line)
            ElseIf tokens(0) = "End" Then
                'terminating an object
                If tokens.Length <> 1 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid End delimiter in form header: §0", line)
                End If
                componentStack.Pop()
                If componentStack.Count = 0 Then
                    'form header has been parsed successfully
                    Return charPos
                End If
            ElseIf tokens(0) = "BeginProperty" Then
                ' Inside "BeginProperty Font", a "Name = ..." line is stored as "Font.Name".
                ' Nested blocks extend the prefix further.
                nameStack.Push(nameStack.Peek() & tokens(1) & ".")
            ElseIf tokens(0) = "EndProperty" Then
                'exit the current property name
                If nameStack.Count > 1 Then nameStack.Pop()
            Else
                'the lines we are interested in
                Dim pattern As String = "(?<name>\S+)\s*=\s*(?<dollar>\$?)(?<value>""([^""]|"""")*""|[^']+)(:(?<offset>.+))?"
                ' The value is either a quoted string, where doubled quotes are allowed, or the
                ' text up to an apostrophe, which drops a trailing comment. An optional "$" before
                ' the value and ":offset" after it are captured separately.
                Dim m As Match = Regex.Match(line, pattern)

                If Not m.Success Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid syntax in form header: §0", line)
                End If

                Dim propName As String = nameStack.Peek() & m.Groups("name").Value
                Dim propValue As String = m.Groups("value").Value.Trim()
                If propValue.IsQuoteDelimited() Then
                    propValue = TranslateHelpers.Unquote(propValue)
                ElseIf propValue.IndexOf("."c) >= 0 Then
                    'this is a non-numeric, non-string value: drop the part after the dot
                    Dim x As Double
                    ' An unquoted value with a dot that isn't a number keeps only the part before
                    ' the dot. Whether "1.5" counts as a number depends on the current culture,
                    ' which Double.TryParse uses.
                    If Not Double.TryParse(propValue, x) Then propValue = propValue.Substring(0, propValue.IndexOf("."c))
                End If
                Dim savedPropValue As Object = propValue
                If m.Groups("offset").Success Then
                    ' With an offset, the saved value is a marker character plus the offset
                    ' instead of the file name: ChrW(8) when "$" was present, ChrW(9) otherwise.
                    ' For example, Picture = "Form1.frx":0000 stores ChrW(9) & "0000".
                    Dim replacementChar As Char = IIF(Of Char)(m.Groups("dollar").Length > 0, ChrW(8), ChrW(9))
                    savedPropValue = replacementChar & m.Groups("offset").Value
                End If
                ' The first value of a repeated property name wins.
                If Not componentStack.Peek().Properties.ContainsKey(propName) Then
                    componentStack.Peek().Properties.Add(propName, savedPropValue)
                End If
            End If
        Next

        'if got thru, it means the header is incorrectly formed
        Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format")
    End Function

    ''' <summary>
    ''' A DataEnvironment header has exactly one Begin. Its child objects come from BeginProperty
    ''' blocks, whose type is taken from the preceding count property at the same level. After
    ''' "NumConnections = 2", the BeginProperty blocks that follow become components of type
    ''' "Connection". Each new level starts with an empty type, so children don't pass their type on
    ''' to grandchildren.
    ''' </summary>
    Private Function ParseDataEnvironmentHeader(fileText As String) As Integer
        Dim charPos As Integer

        'parse the header
        Dim sourceText As New LineSplitter(fileText)
        Dim componentStack As New Stack(Of VBComponent)()
        Dim nameStack As New Stack(Of String)()

        charPos = 0

        For i As Integer = 0 To sourceText.Length - 1
            charPos += sourceText(i).Length + 2
            Dim line As String = sourceText(i).Trim()
            Dim tokens As String() = Regex.Split(line, "\s+")
            If i = 0 Then
                'first line must be the version line
                If line.ToUpper() <> "VERSION 5.00" Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format: §0", line)
                End If
            ElseIf tokens(0) = "Begin" Then
                If tokens.Length <> 3 OrElse componentStack.Count > 0 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid Begin delimiter in DataEnvironment header: §0", line)
                End If
                Dim comp As New VBComponent(tokens(2), "DataEnvironment")
                ProjectItem.Component = comp
                componentStack.Push(comp)
                nameStack.Push("")
            ElseIf tokens(0) = "End" Then
                'terminating an object
                If tokens.Length <> 1 OrElse componentStack.Count <> 1 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid End delimiter in DataEnvironment header: §0", line)
                End If
                ' Returns right after the End line, and the returned offset includes that line.
                componentStack.Pop()
                nameStack.Pop()

                'header has been parsed successfully
                Return charPos
            ElseIf tokens(0) = "BeginProperty" Then
                If tokens.Length <> 2 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid BeginProperty delimiter in DataEnvironment header: §0", line)
                End If
                Dim comp As New VBComponent(tokens(1), nameStack.Peek())
                componentStack.Peek().Components.Add(comp)
                comp.Container = componentStack.Peek()
                componentStack.Push(comp)
                nameStack.Push("")
            ElseIf tokens(0) = "EndProperty" Then
                If tokens.Length <> 1 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid EndProperty delimiter in DataEnvironment header: §0", line)
                End If
                'terminating an object
                componentStack.Pop()
                nameStack.Pop()
                ' An empty stack after EndProperty means it closed the DataEnvironment itself
                ' rather than a child.
                If componentStack.Count = 0 Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Unbalanced EndProperty delimiter in DataEnvironment header: §0", line)
                End If
            Else
                'the lines we are interested in
                Dim pattern As String = "(?<name>\S+)\s*=\s*(?<dollar>\$?)(?<value>""([^""]|"""")*""|[^']+)(:(?<offset>.+))?"
                Dim m As Match = Regex.Match(line, pattern)

                If Not m.Success Then
                    Solution.LogException(ParserMessageCategory.ParsingError, "Invalid syntax in form header: §0", line)
                End If

                Dim propName As String = m.Groups("name").Value
                Dim propValue As String = m.Groups("value").Value.Trim()
                ' Unlike form headers, any unquoted value with a dot is cut at the dot, numbers
                ' included, so "1.5" becomes "1".
                If propValue.StartsEndsWith("""", Nothing) Then
                    propValue = TranslateHelpers.Unquote(propValue)
                ElseIf propValue.IndexOf("."c) >= 0 Then
                    'this is a non-string value: drop the part after the dot
                    propValue = propValue.Substring(0, propValue.IndexOf("."c))
                End If
                Dim savedPropValue As Object = propValue
                If m.Groups("offset").Success Then
                    Dim replacementChar As Char = IIF(Of Char)(m.Groups("dollar").Length > 0, ChrW(8), ChrW(9))
                    savedPropValue = replacementChar & m.Groups("offset").Value
                End If
                If Not componentStack.Peek().Properties.ContainsKey(propName) Then
                    componentStack.Peek().Properties.Add(propName, savedPropValue)
                End If

                'per i sottoinsiemi di DataEnvironment, la prossima riga sara' un BeginProperty
                '(assumiamo che le connection e le recordset siano indicate subito prima del rispettivo begin
                Dim nextLevel As String = Nothing
                Select Case propName
                    Case "NumConnections" : nextLevel = "Connection"
                    Case "NumRecordsets" : nextLevel = "Recordset"
                    Case "NumFields" : nextLevel = "Field"
                    Case "ParamCount" : nextLevel = "Parameter"
                    Case "NumGroups" : nextLevel = "Group"
                    Case "RelationCount" : nextLevel = "Relation"
                    Case "AggregateCount" : nextLevel = "Aggregate"
                End Select

                ' Only a count above zero sets the type. For example, "NumRecordsets = 0" leaves
                ' it unchanged.
                If nextLevel IsNot Nothing AndAlso CInt(savedPropValue) > 0 Then
                    'replace the value at the top of the level stack 
                    nameStack.Pop()
                    nameStack.Push(nextLevel)
                End If
            End If
        Next

        'if got thru, it means the header is incorrectly formed
        Solution.LogException(ParserMessageCategory.ParsingError, "Unrecognized header format")
    End Function

    ''' <summary>Creates the VBSymbol objects representing Form Items</summary>
    Private Sub CreateComponentSymbols()
        ' Components with Index < 0 are single controls named after the control. The others belong
        ' to control arrays: each gets a symbol named by NetName, and the first one with a given
        ' Name also creates the shared array symbol.
        For Each comp As VBComponent In ProjectItem.Component.GetChildComponents(False)
            ' Forms expose their controls as Friend, and the other designers expose them as
            ' Private.
            Dim scope As SymbolScope = IIF(Of SymbolScope)(ProjectItem.IsForm, SymbolScope.Friend, SymbolScope.Private)
            If comp.Index < 0 Then
                comp.Symbol = New VBSymbol(comp.Name, Nothing, ProjectItem.Symbol, SymbolKind.ControlArray, scope, SymbolModifiers.WithEvents, Nothing)
                comp.Symbol.TypeName = comp.TypeName
            Else
                'add array accessor, if necessary
                comp.Symbol = New VBSymbol(comp.NetName, Nothing, ProjectItem.Symbol, SymbolKind.ControlArray, scope, SymbolModifiers.WithEvents, Nothing)
                comp.Symbol.TypeName = comp.TypeName
                If Not ProjectItem.ControlArrays.ContainsKey(comp.Name) Then
                    ProjectItem.ControlArrays.Add(comp.Name, New List(Of VBComponent))
                    CreateControlArraySymbol(comp.Name, comp.TypeName, scope)
                End If
                ProjectItem.ControlArrays(comp.Name).Add(comp)
            End If
        Next
        ProjectItem.Component.Symbol = ProjectItem.Symbol

        'create the members inherited from the matching .NET base class
        Dim baseType As Type = TranslateHelpers.GetNetBaseClass(ProjectItem.Kind)
        ' Members of the matching .NET base class are added after the controls.
        ProjectItem.Symbol.CreateChildSymbols(baseType, Nothing, "")
    End Sub

    Private Function CreateControlArraySymbol(name As String, typeName As String, scope As SymbolScope) As VBSymbol
        Dim controlArray As New VBSymbol(name, Nothing, ProjectItem.Symbol, SymbolKind.ControlArray, scope, SymbolModifiers.Array, Nothing)
        controlArray.TypeName = typeName

        Dim lbound As New VBSymbol("LBound", Nothing, controlArray, SymbolKind.Function, SymbolScope.Public, SymbolModifiers.None, Nothing)
        lbound.TypeName = "Integer"
        Dim ubound As New VBSymbol("UBound", Nothing, controlArray, SymbolKind.Function, SymbolScope.Public, SymbolModifiers.None, Nothing)
        ubound.TypeName = "Integer"
        Dim count As New VBSymbol("Count", Nothing, controlArray, SymbolKind.Const, SymbolScope.Public, SymbolModifiers.None, Nothing)
        count.TypeName = "Integer"
        ' Item is the default member and returns the control type.
        Dim itemAccessor As New VBSymbol("Item", Nothing, controlArray, SymbolKind.Function, SymbolScope.Public, SymbolModifiers.Default, Nothing)
        itemAccessor.TypeName = typeName

        Return controlArray
    End Function

    ''' <summary>
    ''' A Connection is named from ConnectionName, and a Recordset from CommandName, renamed if the
    ''' name is reserved. A command becomes a Sub whose ByVal parameters are its Parameter children.
    ''' </summary>
    Private Sub CreateDataEnvironmentComponentSymbols()
        ProjectItem.Component.Symbol = ProjectItem.Symbol

        'add Name and Symbol information to each component except the DataEnvironment one
        For Each comp As VBComponent In ProjectItem.Component.Components
            Dim typeName As String
            Select Case comp.TypeName
                Case "Connection"
                    comp.Name = TranslateHelpers.RenameIfReserved(comp.GetPropertyValue("ConnectionName", ""), False)
                    comp.Symbol = New VBSymbol(comp.Name, Nothing, ProjectItem.Symbol, SymbolKind.Property, SymbolScope.Public, SymbolModifiers.WithEvents Or SymbolModifiers.ReadOnly, Nothing)
                    comp.NetTypeName = "ADODB.Connection"
                Case "Recordset"
                    comp.Name = TranslateHelpers.RenameIfReserved(comp.GetPropertyValue("CommandName", ""), False)
                    comp.Symbol = New VBSymbol(comp.Name, Nothing, ProjectItem.Symbol, SymbolKind.Sub, SymbolScope.Public, SymbolModifiers.None, Nothing)
                    'add parameters of command execution
                    For Each child As VBComponent In comp.Components
                        If child.TypeName = "Parameter" Then

                            Dim realName As String = child.GetPropertyValue("RealName", "")
                            ' A parameter without UserName uses its RealName.
                            Dim userName As String = TranslateHelpers.RenameIfReserved(child.GetPropertyValue("UserName", realName), False)

                            typeName = TranslateHelpers.HostDataTypeToVB6DataType(child.GetPropertyValue("HostType", -1))
                            Dim param As New VBSymbol(userName, Nothing, comp.Symbol, SymbolKind.Parameter, SymbolScope.None, SymbolModifiers.ByVal, Nothing)
                            param.TypeName = typeName

                        End If
                    Next
                    ' A returning command also gets a read-only ADODB.Recordset property named
                    ' "rs" plus the command name, for example rsGetOrders for GetOrders.
                    If comp.GetPropertyValue(Of Boolean)("IsRSReturning", False) Then
                        Dim rs As New VBSymbol("rs" & comp.Name, Nothing, ProjectItem.Symbol, SymbolKind.Property, SymbolScope.Public, SymbolModifiers.WithEvents Or SymbolModifiers.ReadOnly, Nothing)
                        rs.TypeName = "ADODB.Recordset"
                    End If
                Case Else
                    If VB6SpecialMethods.ConditionalBreak(0) Then Stop
            End Select
            comp.Symbol.TypeName = comp.TypeName
        Next

        ProjectItem.Symbol.CreateChildSymbols(ExternalObjectsHelpers.DefaultDataEnvironmentType, Nothing, "")
    End Sub

#End Region

#Region " Code block parsing code "

    Private Sub ParseSourceCode()

        'nothing to parse
        If String.IsNullOrEmpty(ProjectItem.SourceCode) Then
            'ensure there is at least one line to parse
            ProjectItem.SourceCode = vbCrLf
        End If

        Dim code As String = ProjectItem.SourceCode

        Dim i As Integer = 0

        'parse this file item until the end
        ProjectItem.PushSymbol(ProjectItem.Symbol, True)

        'retrieve the start offset and the length of each statement
        Dim nominativeOffsets() As Integer = Nothing

        ' nominativeOffsets comes back with one entry per statement, and each entry is passed to
        ' ParseStatement as that statement's length.
        Dim statementOffsets() As Integer = ParseHelpers.GetStatementInfo(code, nominativeOffsets, Solution)

        For i = 0 To statementOffsets.Length - 1
            ParseStatement(statementOffsets(i), nominativeOffsets(i))
        Next

        'add any pending statement at the end of the list
        If ProjectItem.Statements.Count > 0 Then
            ' Statements still pending at the end follow the last statement. If the file produced
            ' no statement at all, they go to BeforeStatements.
            ProjectItem.Statements.AddRange(PendingStatements)
        Else
            ProjectItem.BeforeStatements.AddRange(PendingStatements)
        End If

        ' Balances the push of the item symbol made before the statement loop.
        ProjectItem.PopSymbol()
    End Sub

    ''' <summary>Parses a single statement</summary>
    ''' <param name="startIndex">statement begins at this character offset</param>
    ''' <param name="length">length of code being passed</param>
    Private Sub ParseStatement(startIndex As Integer, length As Integer)

        'stop parsing if the ESC key is pressed
        ParseHelpers.CheckEscapeKeyIsPressed(startIndex)

        'make sure that exceptions do not block the parsing operation
        Try
            ParseStatementCore(startIndex, length)

        Catch ex As UserCanceledException
            ' ESC cancellation must still end the whole parse.
            Throw ex
        Catch ex As Exception
            ' Any other exception is logged, so the remaining statements are still parsed.
            Solution.LogException(ParserMessageCategory.ParsingError, "Unable to parse statement at offset §0: §1", startIndex, ex.Message)
            If VB6SpecialMethods.ConditionalBreak(2) Then Stop
        End Try

    End Sub

    ''' <summary>Core method called by ParseStatement</summary>
    ''' <param name="startIndex">statement begins at this character offset</param>
    ''' <param name="length">length of code being passed</param>
    Private Sub ParseStatementCore(startIndex As Integer, length As Integer)
        Dim currentStatement As New VBStatement(Me, startIndex, length)
        'the statement list the current statement is added to (Nothing if none)
        Dim statementList As List(Of VBStatement) = Nothing

        Dim parentSymbol As VBSymbol = ProjectItem.PeekSymbol()

        'adjust ParseMode if it's time to do that
        If ParseMode <> MigrationMode.On AndAlso ParseModeScope > 0 Then
            ParseModeScope -= 1
            If ParseModeScope = 0 Then ParseMode = MigrationMode.On
        End If

        'parsemode pragmas are never excluded
        Dim parsemodePragma As String = VBPragma.Prefix & "\s*parsemode\b"
        If currentStatement.Keyword = "pragma§" AndAlso
            Regex.IsMatch(currentStatement.Text, parsemodePragma, RegexOptions.IgnoreCase) Then
            'nothing to do
        ElseIf ParseMode = MigrationMode.Off Then
            currentStatement.Keyword = "excluded§"
        ElseIf ParseMode = MigrationMode.Remarks Then
            currentStatement.Keyword = "remarked§"
        End If

        Select Case currentStatement.Keyword
            Case "#if"
                ' Each level on the stack is in one of three states. True means the current branch
                ' is active. False means no branch of this #If has been taken yet. Complete means
                ' a branch was already taken, or the enclosing level is inactive. A nested #If
                ' under any non-True level is pushed as Complete without evaluating its condition,
                ' so none of its branches can activate.
                Dim currState As IfState = CompilerIfStack.Peek()
                If currState = IfState.True Then
                    ' The condition is rendered to text. An empty result, a lone quote, "0",
                    ' "false" or "nothing" counts as false and leaves the level False. For
                    ' example, a constant set to 0 that renders as "0" skips the branch.
                    Dim condition As String = VBArgument.EvaluateAndRender(currentStatement.ArgumentText, ProjectItem, ArgumentKind.GenericExpression, False)

                    'set state to false if the expression evaluates to a false value
                    If condition.IsAnyOf("", """", "0", "false", "nothing") Then
                        currState = IfState.False
                    End If
                Else
                    currState = IfState.Complete
                End If
                CompilerIfStack.Push(currState)

            Case "#elseif"
                ' Only a level that is still False evaluates its #ElseIf. A level that was True
                ' has just finished its branch and becomes Complete, and Complete stays Complete.
                Dim currState As IfState = CompilerIfStack.Pop()
                If currState = IfState.False Then
                    Dim condition As String = VBArgument.EvaluateAndRender(currentStatement.ArgumentText, ProjectItem, ArgumentKind.GenericExpression, False)

                    'set state to True unless the expression evaluates to a false value
                    If Not condition.IsAnyOf("", """", "0", "false", "nothing") Then
                        currState = IfState.True
                    End If
                Else
                    currState = IfState.Complete
                End If
                CompilerIfStack.Push(currState)

            Case "#else"
                ' #Else flips True to False and False to True. Complete is pushed back unchanged,
                ' so after a taken #If or #ElseIf branch the #Else body stays inactive.
                Dim currState As IfState = CompilerIfStack.Pop()
                If currState = IfState.True Then
                    currState = IfState.False
                ElseIf currState = IfState.False Then
                    currState = IfState.True
                End If
                CompilerIfStack.Push(currState)

            Case "#end if"
                ' Pops only the level of this #If. The True entry pushed in the constructor stays
                ' at the bottom while #If and #End If balance, so Peek keeps working for code
                ' outside any directive.
                CompilerIfStack.Pop()

            Case "excluded§"
                'code is excluded by a parsemode pragma 
            Case "remarked§"
                'code is remarked by a parsemode pragma

            Case Else
                ' Statements in an inactive branch are kept as "ignored§" pending statements and
                ' create no symbols.
                If CompilerIfStack.Peek() <> IfState.True Then
                    'no statement must be migrated under these circumstances
                    currentStatement.Keyword = "ignored§"
                End If

        End Select

        'go on and use the modified keyword
        Dim keyword As String = currentStatement.Keyword
        Dim statementText As String = currentStatement.CodeText
        Dim tokens() As String = currentStatement.GetArgumentTokens(False)
        'pointer to current token
        Dim index As Integer = 0

        'remember whether the previous statement was a block variable not followed by a line break
        Dim wasBlockVariable As Boolean = LastStatementWasBlockVariableWithoutCRLF
        ' The flag is read and cleared for every statement, so only the statement immediately
        ' after the block Dim can use it.
        LastStatementWasBlockVariableWithoutCRLF = False

        'symbol that starts a new code block (if any)
        Dim beginBlockSymbol As VBSymbol = Nothing
        Dim currentSymbol As VBSymbol = Nothing

        Select Case keyword

            Case "", "#if", "#elseif", "#else", "ignored§", "excluded§", "remarked§"
                'these statements are kept pending
                PendingStatements.Add(currentStatement)

            Case "#end if"
                If LRUStatements IsNot Nothing Then
                    statementList = LRUStatements

                Else
                    PendingStatements.Add(currentStatement)

                End If

            Case "#const"
                'add a new compiler constant to the collection
                currentSymbol = ParseSymbol(tokens, index, currentStatement, Nothing, SymbolKind.CompilerConst, SymbolScope.None, SymbolModifiers.None)

                ProjectItem.CompilerConstants.Add(currentSymbol)

                PendingStatements.Add(currentStatement)

            Case "rem", "pragma§"
                'this is a remark or a pragma

                If keyword = "pragma§" Then ProcessPragma(currentStatement.Text)

                'update the statement list 
                If LRUStatement Is Nothing OrElse LRUStatement.Delimiter = vbCrLf Then
                    PendingStatements.Add(currentStatement)
                ElseIf keyword = "rem" AndAlso wasBlockVariable Then
                    'a remark following a block variable declaration on the same line
                    'is inserted right after the declaration
                    ProjectItem.Statements.Insert(LocalVariablesIndex, currentStatement)
                    LocalVariablesIndex += 1
                ElseIf LRUStatements IsNot Nothing Then
                    'add the remark to the list of the previous statement
                    statementList = LRUStatements
                Else
                    PendingStatements.Add(currentStatement)
                End If

            Case "defint"
                'assigns a default or implicit type to variables 
                ParseDefDirective(statementText, "Integer")

            Case "deflng"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Long")

            Case "defsng"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Single")

            Case "defdbl"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Double")

            Case "defstr"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "String")

            Case "defbool"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Boolean")

            Case "defbyte"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Byte")

            Case "defcur"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Currency")

            Case "defdate"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Date")

            Case "defvar"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Variant")

            Case "defobj"
                'assigns a default or implicit type to variables
                ParseDefDirective(statementText, "Object")

            Case "implements"
                Dim interfaceName As String = currentStatement.ArgumentText.Trim()
                'strip the library name, if present
                Dim className As String = interfaceName
                ' Keeps only the segment after the first dot, so "COMSVCSLib.ObjectControl" gives
                ' ObjectControl. The full name is kept as the value.
                If interfaceName.IndexOf("."c) >= 0 Then className = interfaceName.Split("."c)(1)

                ' COM+ interfaces go to ImplementedWellKnownInterfaces and never to
                ' ImplementedInterfaces.
                If interfaceName.IsAnyOf("COMSVCSLib.ObjectControl", "ObjectControl", "COMSVCSLib.IObjectConstruct", "IObjectConstruct") Then
                    'COM+ interfaces are handled separately
                    ProjectItem.ImplementedWellKnownInterfaces.Add(className, interfaceName)
                Else
                    ProjectItem.ImplementedInterfaces.Add(interfaceName)
                    ProjectItem.ImplementedInterfacesDict.Add(className, interfaceName)
                End If

                statementList = ProjectItem.Statements

            Case "option explicit"
                ProjectItem.OptionExplicit = True

            ' The whole statement text is stored, not just the Text, Binary or Database argument.
            Case "option compare"
                'option compare can be followed by text, binary or database
                ProjectItem.OptionCompare = statementText

            Case "option base"
                ' Stored as text. ParseArrayIndices uses it as the implied lower bound, so it only
                ' affects declarations parsed after this statement.
                ProjectItem.OptionBase = currentStatement.ArgumentText

            Case "option private"
                'nothing to do

            Case "enum"
                ' Enum and Type bodies collect in PendingStatements until End Enum or End Type
                ' decides where they go.
                currentSymbol = New VBSymbol(tokens(index), currentStatement, parentSymbol, SymbolKind.Enum, currentStatement.Scope, SymbolModifiers.None, Nothing)

                statementList = PendingStatements

            Case "enumitem§"
                ' Members take the enum's scope. Their type is forced to Integer, and quotes are
                ' stripped from the value text.
                currentSymbol = ParseSymbol(tokens, index, currentStatement, parentSymbol, SymbolKind.ConstEnumMember, parentSymbol.Scope, SymbolModifiers.None)

                'force the data type to Integer
                currentSymbol.TypeName = "Integer"

                'the value must be unquoted
                currentSymbol.Value = currentSymbol.Value.ToString().DeleteDelimiters("""", Nothing)

                'if this item depends on private symbols, the enum can't be public
                CheckDependsOnContainer(tokens, parentSymbol)

                statementList = PendingStatements

            Case "type"
                currentSymbol = New VBSymbol(tokens(index), currentStatement, parentSymbol, SymbolKind.Type, currentStatement.Scope, SymbolModifiers.None, Nothing)

                statementList = PendingStatements

            Case "typeitem§"
                currentSymbol = ParseSymbol(tokens, index, currentStatement, parentSymbol, SymbolKind.StructMember, parentSymbol.Scope, SymbolModifiers.None)

                'if this item depends on private symbols, the type can't be public
                CheckDependsOnContainer(tokens, parentSymbol)

                statementList = PendingStatements

            ' The whole block moves at once: the Enum or Type line, its members, and any remarks
            ' that were pending before it. Private enums and types stay in Statements, as do
            ' public ones marked by CheckDependsOnContainer. Other public ones go to
            ' BeforeStatements.
            Case "end enum", "end type"
                'store the last item of the enum/type
                PendingStatements.Add(currentStatement)
                'private enum/type (or one that depends on private symbols) -> add to Statements;
                'public enum/type -> add to BeforeStatements
                If parentSymbol.Scope = SymbolScope.Private OrElse parentSymbol.TestModifiers(SymbolModifiers.ByrefString) Then
                    ProjectItem.Statements.AddRange(PendingStatements)
                Else
                    ProjectItem.BeforeStatements.AddRange(PendingStatements)
                End If
                ' Clearing here keeps the next statement from flushing the moved block a second
                ' time.
                PendingStatements.Clear()
                ProjectItem.PopSymbol()

            Case "public", "private"
                'variable declaration at class level

                ParseSymbolList(tokens, index, currentStatement, parentSymbol, SymbolKind.ClassVar, currentStatement.Scope, SymbolModifiers.None)

                statementList = ProjectItem.Statements

            Case "const"
                ParseSymbolList(tokens, index, currentStatement, parentSymbol, SymbolKind.Const, currentStatement.Scope, SymbolModifiers.None)

                statementList = ProjectItem.Statements

            Case "event"
                currentSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, parentSymbol, SymbolKind.Event, currentStatement.Scope, SymbolModifiers.None)

                'add this symbol to the event list
                ProjectItem.EventSymbols.Add(currentSymbol)

                statementList = ProjectItem.Statements

            Case "sub"
                beginBlockSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, parentSymbol, SymbolKind.Sub, currentStatement.Scope, currentStatement.Modifiers)

                'check if this is the Terminate event handler or the Sub Main startup method
                If beginBlockSymbol.Name = OutputCode.FormatString("§0_Terminate", ProjectItem.Kind.ToString()) Then
                    ' The handler name is the kind name plus "_Terminate", such as Class_Terminate
                    ' or Form_Terminate, and it is compared case-sensitively.
                    ProjectItem.SubTerminateName = beginBlockSymbol.Name
                ElseIf beginBlockSymbol.Name.EqualStrings("Main") AndAlso Project.StartupObject = "Sub Main" Then
                    ' Main counts only when the project's startup object is "Sub Main"; the
                    ' module's .NET name is recorded.
                    Project.SubMainModule = ProjectItem.Symbol.NetName
                End If

                statementList = ProjectItem.Statements

            Case "function"
                beginBlockSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, parentSymbol, SymbolKind.Function, currentStatement.Scope, currentStatement.Modifiers)
                ' A function named like the VB_UserMemId -4 member becomes the enumerator.
                If beginBlockSymbol.Name = ProjectItem.NewEnumMember Then beginBlockSymbol.SetModifiers(SymbolModifiers.Enumerator)

                'create another symbol with the same name (the return value of the function)
                CreateLocalVar(beginBlockSymbol)

                statementList = ProjectItem.Statements

            Case "property get"
                ' The accessor is parsed without a parent. GetCreatePropertyData then attaches it
                ' to the shared Property symbol of that name.
                beginBlockSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, Nothing, SymbolKind.PropertyGet, currentStatement.Scope, currentStatement.Modifiers)
                If beginBlockSymbol.Name = ProjectItem.NewEnumMember Then beginBlockSymbol.SetModifiers(SymbolModifiers.Enumerator)
                'create another symbol with the same name (the return value of the property)
                CreateLocalVar(beginBlockSymbol)

                GetCreatePropertyData(beginBlockSymbol, parentSymbol, currentStatement)

                statementList = ProjectItem.Statements

                'check the member flags of the property
                Dim propName As String = beginBlockSymbol.Name
                Dim memberFlagsValue As Integer = ProjectItem.GetMemberFlagsValue(beginBlockSymbol)

                ' Bit 64 or bit 1024 (1088 = 64 + 1024) puts the property in
                ' RuntimeOnlyProperties.
                If (memberFlagsValue And 1088) <> 0 Then
                    ProjectItem.RuntimeOnlyProperties.Add(beginBlockSymbol.Name)
                End If
                If (memberFlagsValue And 4) <> 0 Then
                    ProjectItem.BindableProperties.Add(propName)
                End If
                If (memberFlagsValue And 32) <> 0 Then
                    ProjectItem.DataFieldProperty = propName
                End If

            Case "property let"
                beginBlockSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, Nothing, SymbolKind.PropertyLet, currentStatement.Scope, currentStatement.Modifiers)
                GetCreatePropertyData(beginBlockSymbol, parentSymbol, currentStatement)

                statementList = ProjectItem.Statements

            Case "property set"
                beginBlockSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, Nothing, SymbolKind.PropertySet, currentStatement.Scope, currentStatement.Modifiers)
                GetCreatePropertyData(beginBlockSymbol, parentSymbol, currentStatement)

                statementList = ProjectItem.Statements

            Case "declare sub", "declare function"
                Dim sk As SymbolKind = IIF(Of SymbolKind)(keyword.EndsWith("sub"), SymbolKind.Sub, SymbolKind.Function)
                currentSymbol = ParseSymbolWithArguments(tokens, index, currentStatement, parentSymbol, sk, currentStatement.Scope, currentStatement.Modifiers Or SymbolModifiers.Declare)

                'OLE_COLOR values are passed to APIs as Long
                If currentSymbol.TypeName = "OLE_COLOR" Then currentSymbol.TypeName = "Long"
                For Each param As VBSymbol In currentSymbol.Parameters
                    If param.TypeName = "OLE_COLOR" Then param.TypeName = "Long"
                    ' Renames whatever symbol the name lookup returns until the lookup returns
                    ' this parameter, so each parameter can be found under its own name. If the
                    ' lookup yields an earlier parameter also named x, that one becomes x2.
                    Do While currentSymbol.Symbols(param.Name) IsNot param
                        currentSymbol.Symbols(param.Name).Name &= "2"
                    Loop
                Next

                statementList = ProjectItem.Statements
                Project.DeclareSymbols.Add(currentSymbol)

            Case "dim", "static", "const§"
                Dim sk As SymbolKind = IIF(Of SymbolKind)(keyword = "const§", SymbolKind.Const, SymbolKind.LocalVar)
                Dim m As SymbolModifiers = currentStatement.Modifiers
                ' In a Static procedure, every Dim is treated and registered as Static.
                If keyword = "dim" AndAlso parentSymbol.TestModifiers(SymbolModifiers.Static) Then m = m Or SymbolModifiers.Static
                Dim dimSymbols As VBSymbolCollection = ParseSymbolList(tokens, index, currentStatement, parentSymbol, sk, currentStatement.Scope, m)

                'make sure this variable is registered as "Static"
                If keyword = "static" OrElse parentSymbol.TestModifiers(SymbolModifiers.Static) Then
                    For Each s As VBSymbol In dimSymbols
                        ProjectItem.RegisterStaticVariable(s)
                    Next
                End If

                'if the LocalVariablesIndex has been set then this is a variable inside a code block
                If LocalVariablesIndex >= 0 Then
                    'insert the statement before the outermost code block
                    ProjectItem.Statements.Insert(LocalVariablesIndex, currentStatement)
                    ' Advancing the index keeps several Dim statements of one block in source
                    ' order, all before the outermost block.
                    LocalVariablesIndex += 1
                    ' A " " delimiter means the Dim doesn't end its line. The flag lets a remark
                    ' that follows on the same line be inserted right after the moved Dim (see the
                    ' rem case).
                    If currentStatement.Delimiter = " " Then LastStatementWasBlockVariableWithoutCRLF = True
                Else
                    statementList = ProjectItem.Statements
                End If

            Case "redim", "redim preserve"
                If tokens(index) = "(" Then index += 1
                Do While tokens(index) <> ")"
                    ' Value holds lower/upper bound pairs, so the rank is half its length. For
                    ' example, "ReDim a(1 To 10, 5)" yields four bounds and two dimensions.
                    Dim s As VBSymbol = ParseSymbol(tokens, index, Nothing, Nothing, SymbolKind.LocalVar, SymbolScope.None, SymbolModifiers.Array)
                    If s.Name.IndexOf("."c) < 0 Then
                        'skip member references (e.g. obj.Items)
                        Dim dims As Integer = CType(s.Value, String()).Length \ 2
                        ' The name is looked up first in the current procedure, then at item
                        ' level. An unknown name becomes an implicitly declared local of the
                        ' current procedure, registered as static inside a Static procedure. A
                        ' known array that reports an unknown rank takes its rank from this ReDim.
                        Dim varSymbol As VBSymbol = parentSymbol.Symbols.Item(s.Name)
                        If varSymbol Is Nothing Then varSymbol = ProjectItem.Symbol.Symbols.Item(s.Name)
                        If varSymbol Is Nothing Then
                            varSymbol = s
                            varSymbol.SetModifiers(SymbolModifiers.ImplicitlyDeclared)
                            'properly set value and ParentSymbol properties
                            varSymbol.Value = dims
                            varSymbol.ParentSymbol = parentSymbol
                            parentSymbol.Symbols.Add(varSymbol)
                            If parentSymbol.TestModifiers(SymbolModifiers.Static) Then
                                'register static variables
                                ProjectItem.RegisterStaticVariable(varSymbol)
                            End If
                        ElseIf varSymbol.IsArrayWithUnknownRank() Then
                            'solve the unknown rank issue
                            varSymbol.Value = dims
                        End If
                    End If

                    'eat up the separator, or exit the loop
                    If tokens(index) = "," Then index += 1 Else Exit Do
                Loop

                statementList = ProjectItem.Statements

            Case "end sub", "end function", "end property"
                ' AndAlso binds tighter than OrElse below. The condition reads as End Function
                ' closing a Property Get, or End Sub closing a Property Let or Set. Either case is
                ' renamed to "end property".
                If parentSymbol Is Nothing Then
                ElseIf keyword = "end function" AndAlso parentSymbol.Kind = SymbolKind.PropertyGet OrElse
                    keyword = "end sub" AndAlso (parentSymbol.Kind = SymbolKind.PropertyLet OrElse parentSymbol.Kind = SymbolKind.PropertySet) Then
                    'a property terminated with a different End statement
                    currentStatement.Keyword = "end property"
                End If
                statementList = ProjectItem.Statements
                ' Also resets block tracking, so the next procedure starts at nesting level 0 even
                ' if blocks in this one were unbalanced.
                ProcessCodeBlockEnd()

            Case "if", "select case", "for", "for each",
                 "do", "do while", "do until", "while", "with"
                'when entering the outermost code block, remember where local variables can be inserted
                If BlockNestingLevel = 0 Then
                    ' The outermost block statement lands at Statements.Count +
                    ' PendingStatements.Count, because the pending statements are flushed in front
                    ' of it below. With 10 statements and 2 pending remarks the index is 12. Later
                    ' Dim statements are then inserted just before the block opener and after its
                    ' leading remarks.
                    LocalVariablesIndex = ProjectItem.Statements.Count + PendingStatements.Count
                End If
                BlockNestingLevel += 1
                statementList = ProjectItem.Statements

            Case "end if", "end select", "next", "loop", "loop while", "loop until", "wend", "end with"
                BlockNestingLevel -= 1
                If BlockNestingLevel = 0 Then LocalVariablesIndex = -1
                statementList = ProjectItem.Statements

            Case "else"
                statementList = ProjectItem.Statements

                Dim lastIndex As Integer = PendingStatements.Count - 1

                'if the last pending statement is whitespace on the same line, merge it with this statement
                If currentStatement.Delimiter <> vbCrLf AndAlso lastIndex >= 0 AndAlso Regex.IsMatch(PendingStatements(lastIndex).Text, "^[ \t]+$") Then
                    ' A whitespace-only pending statement just before an Else on the same line is
                    ' folded into the Else. With 3 blanks, the statement is rebuilt to start 3
                    ' characters earlier and be 3 characters longer, and the blank entry is
                    ' dropped.
                    Dim delta As Integer = PendingStatements(lastIndex).Text.Length
                    'recalculate the statement to include the preceding whitespace
                    currentStatement = New VBStatement(Me, startIndex - delta, length + delta)
                    PendingStatements.RemoveAt(lastIndex)
                End If

            Case Else
                statementList = ProjectItem.Statements

        End Select

        If statementList IsNot Nothing Then
            'move pending statements to the target list
            If statementList IsNot PendingStatements Then
                ' Pending remarks, blank statements and directives end up just before the current
                ' statement in its list. When the target is PendingStatements itself (enum and
                ' type bodies), nothing is flushed. The body stays together until End Enum or End
                ' Type.
                statementList.AddRange(PendingStatements)
                PendingStatements.Clear()

            End If
            statementList.Add(currentStatement)

        End If

        ' The block symbol is pushed only after its Sub, Function or Property statement has been
        ' stored. That statement therefore belongs to the outer list, while the statements that
        ' follow see the new symbol as their parent.
        If beginBlockSymbol IsNot Nothing Then
            'new code block started
            ProcessCodeBlockStart(beginBlockSymbol)

        End If

        'finally save the last processed objects
        LRUStatement = currentStatement
        ' This is Nothing when the statement stayed pending. A same-line remark that follows then
        ' also stays pending.
        LRUStatements = statementList
    End Sub

    ''' <summary>
    ''' SymbolModifiers.ByrefString is used on an enum or type as the mark of a dependency on a
    ''' non-public symbol. Once the mark is set, or when the container is already Private, no
    ''' further check is needed.
    ''' </summary>
    Private Sub CheckDependsOnContainer(tokens() As String, parentSymbol As VBSymbol)
        'does the processing only if the container is public and not yet marked
        If parentSymbol.Scope = SymbolScope.Private OrElse parentSymbol.TestModifiers(SymbolModifiers.ByrefString) Then
            Exit Sub

        End If

        ' Any token that names a symbol of this project item marks the container, with two
        ' exceptions: a public Const when this item is a module, and an enum or type that is not
        ' marked itself. Tokens that match no symbol are ignored. For "Public Enum E" with a
        ' member "A = BASE + 1", where BASE is a Private Const, E gets the mark and its statements
        ' stay in Statements.
        For Each name As String In tokens
            If name.Trim().Length = 0 Then Continue For
            Dim symbol As VBSymbol = ProjectItem.Symbol.Symbols(name)
            If symbol Is Nothing Then Continue For

            'the dependency is public if:
            '- it is a public const of a Module
            '- it is an Enum or Type that isn't marked as private dependency
            If symbol.Kind = SymbolKind.Const AndAlso symbol.Scope = SymbolScope.Public AndAlso
                ProjectItem.Kind = ProjectItemKind.Module Then
            ElseIf symbol.IsKindOf(SymbolKind.Enum, SymbolKind.Type) AndAlso
                Not symbol.TestModifiers(SymbolModifiers.ByrefString) Then
            Else
                'this is a private dependency
                parentSymbol.SetModifiers(SymbolModifiers.ByrefString)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Processes a pragma</summary>
    Private Sub ProcessPragma(text As String)
        Dim p As New VBPragma(text, Nothing)
        If Not p.IsValid Then Exit Sub

        Select Case p.Name
            Case "setlanguage"
                Project.ProcessPragma(p, False, Nothing)

            Case "parsemode"
                'arguments are the MigrationMode and the number of statements it applies to
                '(0 means that this mode goes on until changed)
                ParseMode = p.Arguments(0).ParseEnum(Of MigrationMode)()
                ParseModeScope = CInt(p.Arguments(1))
                ' The extra 1 compensates for the countdown in ParseStatementCore; see the worked
                ' example there.
                If ParseModeScope > 0 Then
                    'we want the current statement and the next n statement, so:
                    ParseModeScope += 1
                End If

            Case "classrendermode"
                'this pragma is applied to a class whose render mode was manually set
                If ProjectItem.Kind = ProjectItemKind.Class Then
                    ' Ignored for items other than classes.
                    ProjectItem.RenderMode = p.Arguments(0).ParseEnum(Of ClassRenderMode)()
                End If

            Case "applyrenamerules"
                Solution.ProcessApplyRenameRules(p)

            Case Else
                If p.SyntaxInfo.Behavior = PragmaBehavior.AssociateAtParsing Then
                    If p.Scope = "project:" Then
                        'if this pragma is at project level, associate it with the project symbol
                        Project.Symbol.Pragmas.Add(p)
                    ElseIf p.Scope.Length = 0 Then
                        'if this pragma is at class or method level, associate it with the most immediate symbol
                        'under construction
                        Dim symb As VBSymbol = ProjectItem.PeekSymbol()
                        If symb.IsKindOf(SymbolKind.PropertyGet, SymbolKind.PropertyLet, SymbolKind.PropertySet) Then
                            'use the Property symbol, not its individual accessor
                            symb = symb.ParentSymbol
                        End If
                        symb.Pragmas.Add(p)
                    Else
                        Dim s As VBSymbol = ProjectItem.FindSymbol(p.Scope, Nothing, False, Nothing, "")
                        If s IsNot Nothing AndAlso s.Kind = SymbolKind.Parameter Then
                            'add pragma to parameter
                            s.Pragmas.Add(p)
                        End If
                    End If

                End If

        End Select
    End Sub

    ''' <summary>Replaces the top-level symbol when a block statement is found</summary>
    Private Sub ProcessCodeBlockStart(newTopSymbol As VBSymbol)
        ProjectItem.PushSymbol(newTopSymbol, False)
    End Sub

    Private Sub ProcessCodeBlockEnd()
        ProjectItem.PopSymbol()

        LocalVariablesIndex = -1
        BlockNestingLevel = 0
    End Sub

    ''' <summary>Create a local VBSymbol tied to the return value of a property or function</summary>
    ''' <param name="funcSymb">Property or function to be parsed</param> 
    Private Sub CreateLocalVar(funcSymb As VBSymbol)
        ' The local shares the procedure's name, type and modifiers, plus ReturnVariable, so the
        ' body has a variable named after the procedure for its return value.
        Dim symbol As New VBSymbol(funcSymb.Name, SymbolKind.LocalVar, funcSymb.Value, funcSymb.NetType)
        symbol.Modifiers = funcSymb.Modifiers Or SymbolModifiers.ReturnVariable
        symbol.TypeName = funcSymb.TypeName
        symbol.ParentSymbol = funcSymb
        funcSymb.Symbols.Add(symbol)
    End Sub


    ''' <summary>
    ''' The first accessor of a name creates the Property symbol and its data; later accessors only
    ''' widen scope and optional parameters. ReadOnly and WriteOnly are recomputed after every
    ''' accessor. A Get alone gives ReadOnly, a Let or Set alone gives WriteOnly, and once both
    ''' kinds exist both flags are cleared.
    ''' </summary>
    Private Function GetCreatePropertyData(currSymb As VBSymbol, parentSymbol As VBSymbol, statement As VBStatement) As VBPropertyData
        'currSymb is the newly parsed symbol
        Dim propName As String = currSymb.Name

        'check whether we already added any accessor for this property 
        Dim [property] As VBPropertyData = Nothing
        If Not ProjectItem.Properties.TryGetValue(propName, [property]) Then
            'add the Property symbol that is associated with this property
            Dim propSymb As New VBSymbol(propName, statement, parentSymbol, SymbolKind.Property, currSymb.Scope, SymbolModifiers.None, Nothing)
            [property] = New VBPropertyData(propSymb)

            ProjectItem.Properties.Add(propName, [property])

            'assign modifiers
            If propSymb.Name.EqualStrings(ProjectItem.NewEnumMember) Then propSymb.SetModifiers(SymbolModifiers.Enumerator)
            If propSymb.Name.EqualStrings(ProjectItem.DefaultMemberName) Then propSymb.SetModifiers(SymbolModifiers.Default)

            'the Let/Set accessor has one more parameter (the value) than the Get accessor
            Dim nextSymb As VBSymbol = currSymb
            ' A Let or Set accessor carries the assigned value as its last parameter. That
            ' parameter supplies the property type and is not a property parameter. For "Property
            ' Let Item(ByVal i As Long, ByVal v As String)", the property gets type String and one
            ' parameter, i. It is flagged RequiresGetSetMethods unless it is the default member.
            Dim paramsCount As Integer = currSymb.ParametersCount
            If currSymb.Kind <> SymbolKind.PropertyGet Then
                'the last parameter of a Let/Set accessor is the value being assigned
                nextSymb = currSymb.Parameters(paramsCount - 1)
                paramsCount -= 1
            End If

            If paramsCount > 0 AndAlso Not propSymb.IsDefaultMember(False) Then
                'property must be accessed via GetItem/SetItem statements
                [property].RequiresGetSetMethods = True

            End If

            'save data type for the whole property
            propSymb.TypeName = nextSymb.TypeName

            If nextSymb.TestModifiers(SymbolModifiers.Array) Then propSymb.SetModifiers(SymbolModifiers.Array)


            ' Property parameters are new symbols built from the first accessor's parameters. They
            ' are always ByVal, whatever the accessor declared.
            For i As Integer = 0 To paramsCount - 1
                Dim propParamSym As VBSymbol = currSymb.Symbols(i)
                Dim paramSym As New VBSymbol(propParamSym.Name, Nothing, propSymb, SymbolKind.Parameter, SymbolScope.None, propParamSym.Modifiers, Nothing)
                paramSym.TypeName = propParamSym.TypeName
                paramSym.ClearModifiers(SymbolModifiers.ByRef)
                paramSym.SetModifiers(SymbolModifiers.ByVal)
                paramSym.Value = propParamSym.Value
            Next

        Else
            'ensure that the property gets the higher visibility of its accessors
            Dim scope As SymbolScope = IIF(Of SymbolScope)(statement.Scope = SymbolScope.None, SymbolScope.Public, statement.Scope)
            ' An accessor without a scope keyword counts as Public. The property keeps the wider
            ' of its accessors' scopes.
            [property].Symbol.Scope = VBSymbol.HigherVisibilityScope([property].Symbol.Scope, scope)

            'parameters that are optional in this accessor become optional in the Property symbol
            For i As Integer = 0 To [property].Symbol.ParametersCount - 1
                Dim propSymb As VBSymbol = [property].Symbol.Symbols(i)
                ' Relies on each accessor's first symbols being its parameters, in the same order
                ' as in the first accessor, so index i refers to the same parameter in both.
                If currSymb.Symbols(i).IsOptionalParameter() AndAlso Not propSymb.IsOptionalParameter() Then
                    propSymb.SetModifiers(SymbolModifiers.Optional)
                    propSymb.Value = currSymb.Symbols(i).Value
                End If
            Next
        End If

        'moves the block symbol to its rightful owner
        currSymb.ParentSymbol = [property].Symbol
        Select Case currSymb.Kind
            Case SymbolKind.PropertyGet
                [property].GetSymbol = currSymb
            Case SymbolKind.PropertyLet
                [property].LetSymbol = currSymb
            Case SymbolKind.PropertySet
                [property].SetSymbol = currSymb
        End Select

        'adjust some key modifiers
        If [property].GetSymbol IsNot Nothing AndAlso [property].LetSymbol Is Nothing AndAlso [property].SetSymbol Is Nothing Then
            [property].Symbol.SetModifiers(SymbolModifiers.ReadOnly)
        ElseIf [property].GetSymbol Is Nothing AndAlso ([property].LetSymbol IsNot Nothing OrElse [property].SetSymbol IsNot Nothing) Then
            [property].Symbol.SetModifiers(SymbolModifiers.WriteOnly)
        Else
            [property].Symbol.ClearModifiers(SymbolModifiers.ReadOnly)
            [property].Symbol.ClearModifiers(SymbolModifiers.WriteOnly)
        End If

        Return [property]
    End Function

    Private Sub ParseDefDirective(code As String, dataType As String)
        'matches letter ranges (e.g. A-Z) and single letters
        Dim fixImplicitRegex As String = "\b(?<from>[a-z])-(?<to>[a-z]\b)|\b(?<char>[a-z])\b"
        ' ImplicitTypes has one slot per letter, with index 0 for A. The text is upper-cased first
        ' so the Asc arithmetic works. Only single-letter words match, so the Def keyword itself
        ' is skipped. "DefInt A-C, X" sets A, B, C and X to Integer; a reversed range such as Z-A
        ' sets nothing.
        For Each m As Match In Regex.Matches(code.ToUpper(), fixImplicitRegex, RegexOptions.IgnoreCase)
            If m.Groups("char").Success Then
                ProjectItem.ImplicitTypes(Asc(m.Groups("char").Value) - Asc("A"c)) = dataType
            Else
                For i As Integer = Asc(m.Groups("from").Value) To Asc(m.Groups("to").Value)
                    ProjectItem.ImplicitTypes(i - Asc("A"c)) = dataType
                Next
            End If
        Next
    End Sub

#End Region

#Region "Symbol parsing command"

    Private Function ParseSymbolWithArguments(tokens() As String, ByRef index As Integer, statement As VBStatement, 
                                       parent As VBSymbol, kind As SymbolKind,
                                       Optional scope As SymbolScope = SymbolScope.None,
                                       Optional modifiers As SymbolModifiers = SymbolModifiers.None) As VBSymbol

        Dim symbol As New VBSymbol(tokens(index), statement, parent, kind, scope, modifiers, ProjectItem.ImplicitTypes)
        index += 1
        Dim dllName As String = ""
        Dim aliasName As String = ""

        'in case of API declarations, the name of the library follows
        If tokens(index).EqualStrings("lib") Then
            ' For Lib "kernel32", dllName is kernel32; a ".dll" extension is removed.
            dllName = tokens(index + 1).DeleteDelimiters(Nothing, Nothing)
            index += 2
            'remove the ".dll" extension if necessary
            If IsDllFile(dllName) Then dllName = dllName.DeleteFromEnd(4)
        End If
        'capture the alias name
        If tokens(index).EqualStrings("alias") Then
            aliasName = tokens(index + 1).DeleteDelimiters(Nothing, Nothing)
            index += 2
        End If

        'read the arguments
        ParseSymbolList(tokens, index, statement, symbol, SymbolKind.Parameter, SymbolScope.None, SymbolModifiers.None)

        'set the Value property for this symbol as a string composed as:
        '<dllname>#<sub/function name>
        If dllName.Length > 0 Then
            ' Value has the form "<dll>#<entry>", using the alias when one is present. A Declare
            ' of MessageBox Lib "user32" Alias "MessageBoxA" gets "user32#MessageBoxA".
            If aliasName.Length = 0 Then aliasName = symbol.Name
            Dim value As String = OutputCode.FormatString("§0#§1", dllName, aliasName)
            symbol.Value = value

            Dim changedParameters As String = Nothing
            Dim paramName As String
            Dim param As VBSymbol
            'retrieve the parameters that must be passed as ByRef strings
            TranslateHelpers.GetDeclareAlias(dllName, symbol.Name, Nothing, changedParameters)

            If TranslateHelpers.UseCSharp AndAlso
                Not String.IsNullOrEmpty(changedParameters) Then
                ' Only for C# output. changedParameters lists parameter indexes separated by
                ' commas, and each listed ByVal String parameter becomes ByRef with ByrefString.
                For Each paramName In changedParameters.Split(","c)
                    param = symbol.Parameters(CInt(paramName))
                    If param.TypeName = "String" AndAlso
                            param.TestModifiers(SymbolModifiers.ByVal) Then
                        param.ClearModifiers(SymbolModifiers.ByVal)
                        param.SetModifiers(SymbolModifiers.ByRef Or SymbolModifiers.ByrefString)
                    End If
                Next
            End If

        End If

        Return symbol
    End Function

    ''' <summary>Create symbols for a specified series of variables (method argument list or Dim/Static statement)</summary>
    Private Function ParseSymbolList(tokens() As String, ByRef index As Integer, statement As VBStatement,
                      parent As VBSymbol, kind As SymbolKind,
                      Optional scope As SymbolScope = SymbolScope.None,
                      Optional modifiers As SymbolModifiers = SymbolModifiers.None) As VBSymbolCollection

        Dim symbols As New VBSymbolCollection()

        ' Parameter lists start with "(", while Dim and Const lists don't. The loop ends at ")" or
        ' at the first symbol not followed by a comma.
        If tokens(index) = "(" Then
            index += 1
        End If

        While tokens(index) <> ")"
            'read a variable symbol and save it to the collection
            Dim symbol As VBSymbol = ParseSymbol(tokens, index, statement, parent, kind, scope, modifiers)
            symbols.Add(symbol)
            'skip the separating comma, or exit the loop
            If tokens(index) = "," Then index += 1 Else Exit While
        End While

        'read the return type if parent is present and a closing parenthesis has been found
        If tokens(index) = ")" AndAlso parent IsNot Nothing Then
            ' The return type is read only when a parent is given and the list ended on ")".
            ' "Function F(a As Long) As String()" sets F to String with the Array modifier.
            index += 1

            If index < tokens.Length AndAlso tokens(index).ToLower() = "as" Then
                'read the "As Type" part, if any
                index += 1
                parent.TypeName = ParseHelpers.ParseTypeName(tokens, index)

                'see whether this is an array without known rank (eats two tokens up if true)
                If index + 1 < tokens.Length AndAlso tokens(index) = "(" AndAlso tokens(index + 1) = ")" Then
                    parent.SetModifiers(SymbolModifiers.Array)
                    index += 2
                End If
            ElseIf parent.IsTypeRequired() Then
                'handle missing "As Type"
                If parent.TypeName <> "" Then
                    ' Without As, a type that is already set only adds MissingAs; no type at all
                    ' is logged.
                    parent.SetModifiers(SymbolModifiers.MissingAs)
                Else
                    Solution.LogException(ParserMessageCategory.ParsingError, "Parsing error")
                End If
            End If
        End If

        Return symbols
    End Function


    ''' <summary>Parses a single variable symbol</summary>
    ''' <param name="code">the code to be decoded</param>
    ''' <param name="parent">the symbol that contains this variable</param>
    ''' <param name="kind">the kind of symbol</param>
    Private Function ParseSymbol(code As String, parent As VBSymbol, kind As SymbolKind,
                      Optional scope As SymbolScope = SymbolScope.None,
                      Optional modifiers As SymbolModifiers = SymbolModifiers.None) As VBSymbol

        ' Builds a symbol from a declaration string. It is used for the members synthesized in
        ' UpdateLookupCollections.
        Dim tokens() As String = ParseHelpers.GetTokens(code, False)

        Return ParseSymbol(tokens, 0, Nothing, parent, kind, scope, modifiers)
    End Function

    ''' <summary>Parses a single variable symbol</summary>
    ''' <param name="tokens">array of tokens</param> 
    ''' <param name="index">index of current token. Adjusted at method return</param> 
    ''' <param name="parent">the symbol that contains this variable</param>
    ''' <param name="kind">the kind of symbol about to be parsed</param>
    Private Function ParseSymbol(tokens() As String, ByRef index As Integer, statement As VBStatement,
                      parent As VBSymbol, kind As SymbolKind,
                      Optional scope As SymbolScope = SymbolScope.None,
                      Optional modifiers As SymbolModifiers = SymbolModifiers.None) As VBSymbol

        Dim code As String = ""
        Dim varValue As String = ""
        Dim varAsType As String = ""
        ' Only one of WithEvents, Optional or ParamArray is recognized, and it must come before
        ' ByVal or ByRef. "Optional ByVal x As Long" is read in full.
        Dim lowerToken As String = tokens(index).ToLower()

        If lowerToken = "withevents" Then
            modifiers = modifiers Or SymbolModifiers.WithEvents
            index += 1
            lowerToken = tokens(index).ToLower()

        ElseIf lowerToken = "optional" Then
            modifiers = modifiers Or SymbolModifiers.Optional
            index += 1
            lowerToken = tokens(index).ToLower()
        ElseIf lowerToken = "paramarray" Then
            modifiers = modifiers Or SymbolModifiers.ParamArray
            index += 1
            lowerToken = tokens(index).ToLower()
        End If

        If lowerToken = "byval" Then
            modifiers = modifiers Or SymbolModifiers.ByVal
            index += 1
        ElseIf lowerToken = "byref" Then
            modifiers = modifiers Or SymbolModifiers.ByRef
            index += 1
        End If

        'eat one or more tokens if name is composed, e.g. Prop.Item
        code = tokens(index)
        ' Dotted names such as "Prop.Item" are joined into one name. A token must follow the name.
        While tokens(index + 1) = "."
            index += 2
            code &= "." & tokens(index)
        End While

        Dim typeFromType() As String = ProjectItem.ImplicitTypes
        If kind = SymbolKind.CompilerConst Then typeFromType = Nothing

        'check for type suffix in variable declaration
        Dim varAsTypeCandidate As String = ParseHelpers.TypeCharToTypeName(tokens(index), Nothing)
        ' A type character on the name sets the type, but an As clause below overrides it. With
        ' neither, MissingAs is set.
        If Not String.IsNullOrEmpty(varAsTypeCandidate) Then varAsType = varAsTypeCandidate

        Dim symbol As New VBSymbol(code, statement, parent, kind, scope, modifiers, typeFromType)
        index += 1

        lowerToken = tokens(index).ToLower()
        ' For "()", Value is an empty bound list; otherwise it holds the pairs from
        ' ParseArrayIndices. index is then moved past the closing parenthesis.
        If lowerToken = "(" Then
            symbol.SetModifiers(SymbolModifiers.Array)
            symbol.Value = ParseArrayIndices(tokens, index)
            index += 1
            lowerToken = tokens(index).ToLower()
        End If

        If lowerToken = "as" Then
            'there is a "As <type>" clause
            index += 1
            'skip the "new" keyword, if any
            If tokens(index).ToLower() = "new" Then
                symbol.SetModifiers(SymbolModifiers.AsNew)
                index += 1
            End If
            'read the data type for this variable
            varAsType = ParseHelpers.ParseTypeName(tokens, index)
            lowerToken = tokens(index).ToLower()
        ElseIf varAsTypeCandidate.Length = 0 Then
            'this symbol declares no type
            symbol.SetModifiers(SymbolModifiers.MissingAs)
        End If

        If lowerToken = "=" Then
            'there is a value
            index += 1

            ' The value runs up to the next "," or ")", so Const values and Optional defaults stop
            ' at the next item. Without As, the value may supply the type.
            varValue = ParseHelpers.ReadUntilToken(tokens, index, ",", ")", "")
            symbol.Value = varValue

            'set the current variable type if not specified
            If String.IsNullOrEmpty(varAsType) Then
                varAsTypeCandidate = ParseHelpers.TypeCharToTypeName(varValue, Nothing)
                If Not String.IsNullOrEmpty(varAsTypeCandidate) Then varAsType = varAsTypeCandidate
            End If
        End If

        'varAsType can be VB6ByrefString if this is a ByRef String declaration
        If varAsType.EqualStrings(VB6ByrefStringName) Then
            ' A type named VB6ByrefStringName marks a ByRef String. It becomes String and loses
            ' ByVal, and inside a Declare it is also made ByRef.
            varAsType = "String"
            'avoid that the ByVal modifier is added by default
            symbol.ClearModifiers(SymbolModifiers.ByVal)
            symbol.SetModifiers(SymbolModifiers.ByrefString)
            'API arguments are necessarily passed ByRef
            If symbol.ParentSymbol.IsDeclare() Then
                symbol.SetModifiers(SymbolModifiers.ByRef)
            End If

        End If

        If varAsType.Length > 0 Then symbol.TypeName = varAsType

        Return symbol
    End Function

    ''' <summary>
    ''' Returns a flat list with the lower and then the upper bound of each dimension. A dimension
    ''' without "To" gets ProjectItem.OptionBase as its lower bound. With Option Base "0", "(5, 1 To
    ''' 3)" gives {"0", "5", "1", "3"}, and "()" gives an empty array. Tokens of a bound are joined
    ''' without spaces, and nested parentheses such as UBound(b) stay inside the bound text. On
    ''' return, index points at the closing parenthesis.
    ''' </summary>
    Private Function ParseArrayIndices(tokens() As String, ByRef index As Integer) As String()
        'returns the lower and upper bound of each dimension of the array being declared
        '(the Option Base value is used when the lower bound is omitted)
        Dim arrayIndices As New List(Of String)()
        Dim firstBound As Boolean = True
        Dim range As String = ""

        If tokens(index) = "(" Then
            index += 1
        End If

        Dim parenthesesCount As Integer = 1
        Do
            Dim token As String = tokens(index)
            If token = "" Then
                Exit Do

            ElseIf token = "(" Then
                parenthesesCount += 1

            ElseIf token = ")" AndAlso parenthesesCount > 1 Then
                parenthesesCount -= 1

            ElseIf token.EqualStrings("To") Then
                arrayIndices.Add(range)
                range = ""
                token = ""
                firstBound = False

            ElseIf token = "," OrElse token = ")" Then
                If parenthesesCount = 1 Then
                    If range.Length > 0 Then
                        ' A lone bound is the upper one. OptionBase is added in front of it so
                        ' that the pairs stay aligned.
                        If firstBound Then arrayIndices.Add(ProjectItem.OptionBase)
                        arrayIndices.Add(range)
                    End If
                    If token = ")" Then Exit Do
                    range = ""
                    token = ""
                    firstBound = True
                End If

            End If
            range &= token
            index += 1
        Loop

        Return arrayIndices.ToArray()
    End Function

#End Region

#Region "Update Lookup Collections of ParentSymbols"

    'distributes the symbols of the project item into the lookup collections
    'of the project item and of the project
    Private Sub UpdateLookupCollections()

        ' Every item's own symbol is a public type of the project.
        Project.PublicTypes.Add(ProjectItem.Symbol)

        If ProjectItem.Kind = ProjectItemKind.Module Then
            ProjectItem.PublicSymbols.Add(ProjectItem.Symbol)
        Else
            'define the Me symbol
            Dim meSymbol As New VBSymbol("Me", Nothing, ProjectItem.Symbol, SymbolKind.ClassVar, SymbolScope.Friend, SymbolModifiers.None, Nothing)
            meSymbol.TypeName = ProjectItem.Name
            meSymbol.TypeSymbol = ProjectItem.Symbol

            'create an Instance symbol wherever appropriate
            If ProjectItem.IsForm Then
                'forms get a default instance name that works like a global var
                Dim defInstanceSymbol As New VBSymbol(ProjectItem.Name, Nothing, Nothing, SymbolKind.ClassVar, SymbolScope.Public, SymbolModifiers.DefaultInstance, Nothing)
                ' Forms get a project-level instance named after the form, with no parent symbol.
                ' DataEnvironments get "<Name>_DefInstance" instead.
                defInstanceSymbol.TypeName = ProjectItem.Name
                Project.FormInstances.Add(defInstanceSymbol)

            ElseIf ProjectItem.RendersAsUserControl() Then
                'name of this user control (could be User Control, UserDocument or PropertyPage)
                Dim ucTypeName As String = ProjectItem.Kind.ToString()

                Dim usercontrolSymbol As New VBSymbol(ucTypeName, Nothing, ProjectItem.Symbol, SymbolKind.ClassVar, SymbolScope.Friend, SymbolModifiers.None, Nothing)
                usercontrolSymbol.TypeSymbol = ProjectItem.Symbol
                usercontrolSymbol.NetType = TranslateHelpers.GetNetBaseClass(ProjectItem.Kind)

            ElseIf ProjectItem.Kind = ProjectItemKind.DataEnvironment Then
                'add a DefInstance variable
                Dim defInstanceSymbol As New VBSymbol(ProjectItem.Name & "_DefInstance", Nothing, Nothing, SymbolKind.ClassVar, SymbolScope.Public, SymbolModifiers.DefaultInstance, Nothing)
                defInstanceSymbol.TypeName = ProjectItem.Name
                Project.DataEnvironmentInstances.Add(ProjectItem.Name, defInstanceSymbol)
            End If

        End If

        If ProjectItem.Component.IsDataSourceClass() Then
            'the object is a data source, so we must add two members
            ProjectItem.PrivateSymbols.Add(ParseSymbol("DataMemberChanged(ByVal dataMember As String) ", ProjectItem.Symbol, SymbolKind.Sub, SymbolScope.Friend, SymbolModifiers.None))
            ProjectItem.PrivateSymbols.Add(ParseSymbol("DataMembers() As DataMembers", ProjectItem.Symbol, SymbolKind.PropertyGet, SymbolScope.Friend, SymbolModifiers.None))
        End If

        If ProjectItem.Component.IsSimpleBoundClass() Then
            'add CanPropertyChange and PropertyChanged methods
            ProjectItem.PrivateSymbols.Add(ParseSymbol("CanPropertyChange(ByVal propertyName As String) As Boolean", ProjectItem.Symbol, SymbolKind.Function, SymbolScope.Friend, SymbolModifiers.None))
            ProjectItem.PrivateSymbols.Add(ParseSymbol("PropertyChanged(ByVal propertyName As String) ", ProjectItem.Symbol, SymbolKind.Sub, SymbolScope.Friend, SymbolModifiers.None))
        End If

        If ProjectItem.HasDesigner Then
            'register the designer object in the WithEventsSymbols collection
            Dim defName As String = ProjectItem.Kind.ToString()
            ' The designer is registered under its kind name, such as "Form". An existing entry is
            ' only traced.
            If Not ProjectItem.WithEventsSymbols.ContainsKey(defName) Then
                ProjectItem.WithEventsSymbols.Add(defName, ProjectItem.Symbol)
            Else
                DebugHelpers.Trace(1, "Unable to add symbol {0} to the list of WithEvent symbols in project item {1}", defName, ProjectItem.Name)
            End If
        End If

        'distribute symbols into public and private collections, manage WithEvents collection
        Dim defaultMemberSymbol As VBSymbol = Nothing
        For Each symb As VBSymbol In ProjectItem.Symbol.Symbols
            ' Anything not Private, Friend included, counts as public. Private enums put their
            ' items in PrivateSymbols, and public enums add theirs to the project's
            ' PublicEnumItems. Types are listed without their members.
            If symb.Scope = SymbolScope.Private Then
                If symb.Kind = SymbolKind.Enum Then
                    ProjectItem.PrivateTypes.Add(symb)
                    ProjectItem.PrivateSymbols.AddRange(symb.Symbols)
                ElseIf symb.Kind = SymbolKind.Type Then
                    ProjectItem.PrivateTypes.Add(symb)
                Else
                    ProjectItem.PrivateSymbols.Add(symb)
                End If
            Else
                ProjectItem.PublicSymbols.Add(symb)
                ' Create a PublicTypes entry
                If symb.Kind = SymbolKind.Enum Then
                    Project.PublicTypes.Add(symb)
                    Project.PublicEnumItems.AddRange(symb.Symbols)
                ElseIf symb.Kind = SymbolKind.Type Then
                    Project.PublicTypes.Add(symb)
                End If
            End If

            'register WithEvents members
            If symb.TestModifiers(SymbolModifiers.WithEvents) AndAlso Not ProjectItem.WithEventsSymbols.ContainsKey(symb.Name) Then
                ' The first symbol with a given name wins.
                ProjectItem.WithEventsSymbols.Add(symb.Name, symb)
            End If

            'also intercept member marked as default
            If symb.Name.EqualStrings(ProjectItem.DefaultMemberName) Then
                ' Every symbol matching DefaultMemberName is marked Default, and the last one
                ' found is kept.
                symb.SetModifiers(SymbolModifiers.Default)
                defaultMemberSymbol = symb
            End If

        Next

        ' Only a default Property gets an unnamed mirror, which shares its type and parameter
        ' symbols.
        If defaultMemberSymbol IsNot Nothing AndAlso defaultMemberSymbol.Kind = SymbolKind.Property Then
            'create an unnamed symbol that mirrors the default property
            Dim parentProp As New VBSymbol("", Nothing, ProjectItem.Symbol, defaultMemberSymbol.Kind, defaultMemberSymbol.Scope, defaultMemberSymbol.Modifiers, Nothing)
            parentProp.TypeName = defaultMemberSymbol.TypeName
            parentProp.NetType = defaultMemberSymbol.NetType
            For Each p As VBSymbol In defaultMemberSymbol.Parameters
                parentProp.Symbols.Add(p)
            Next
        End If

    End Sub

#End Region

End Class
