Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Runtime.InteropServices

Imports DorteTia.VB6Library
Imports Microsoft.Win32

<ComVisible(True)>
Partial Public Class VBProject

#Region "Fields"

	''' <summary>
	''' GUID of the linked component providing TraceCode functionality
	''' </summary>
	Private Const TraceGuid As String = "71575411-6C1C-43A2-B100-AD1A8097AF2C"
	''' <summary>
	''' RemoveTraceCode finds the trace module by this exact name. Insert and removal must use
	''' the same constant for both the VB_Name and the Module= entry.
	''' </summary>
	Private Const MODULE_NAME As String = "VBMigrationPartner_AppTrace"

#End Region

#Region "Project data"

	''' <summary>
	''' Full path of the VB6 project file
	''' </summary>
	Public ReadOnly FileName As String

	''' <summary>
	''' Folder of the VB6 project file
	''' </summary>
	Public ReadOnly FilePath As String

	''' <summary>
	''' Text of the VB6 project file
	''' </summary>
	Public FileText As String

	''' <summary>
	''' Path of the current output directory
	''' </summary>
	Public OutputPath As String

	Public ReadOnly Name As String
	Public ReadOnly Kind As ProjectKind
	Public Symbol As VBSymbol
	Public ReadOnly Solution As VBSolution

	Public ReadOnly ProjectItems As New List(Of VBProjectItem)
	Public ReadOnly ProjectReferences As New List(Of VBProjectReference)
	Public ReadOnly ObjectReferences As New List(Of String)
	Public ReadOnly Properties As New StringDictionary(Of String)
	Public ReadOnly ImportedNamespaces As New StringDictionary(Of Boolean)

#End Region

#Region "Public fields"

	''' <summary>
	''' Pragmas defined in the pragma files
	''' </summary>
	Public ReadOnly PreparsedPragmas As New List(Of VBPragma)

	''' <summary>
	''' Pragmas for given source file
	''' </summary>
	Public ReadOnly PositionalPragmas As New StringDictionary(Of List(Of String))

	''' <summary>
	''' Startup object, if any
	''' </summary>
	Public StartupObject As String = ""

	''' <summary>
	''' Startup MDI child, if any
	''' </summary>
	Public StartupMdiChild As String = ""

	''' <summary>
	''' Module containing the Main method, if only a Main procedure was defined
	''' </summary>
	Public SubMainModule As String = ""

	''' <summary>
	''' Name of the .res file associated with this project
	''' </summary>
	Public ResourceFileName As String = ""

	''' <summary>
	''' Contents of the .resx file (could be replaced by pragmas)
	''' </summary>
	Public ResourceFileText As String = Nothing

	''' <summary>
	''' Names and contents of .resx files for culture variations
	''' </summary>
	Public LocalizedResourceFiles As New StringDictionary(Of String)

	''' <summary>
	''' List of assemblies referenced by this project
	''' </summary>
	Public ReadOnly ReferencedAssemblies As New List(Of Assembly)

	''' <summary>
	''' List of assemblies that were explicitly referenced by project
	''' </summary>
	Public ReadOnly ExplicitlyReferencedAssemblies As New List(Of Assembly)

	''' <summary>
	''' List of projects imported by this project
	''' </summary>
	Public ReadOnly ReferencedProjects As New List(Of String)

	''' <summary>
	''' List of files that need to be copied to the output directory
	''' </summary>
	Public ReadOnly DataFiles As New List(Of String)

	''' <summary>
	''' Path and kind of extra source files to compile into this project
	''' </summary>
	Public ReadOnly AdditionalSourceFiles As New StringDictionary(Of ProjectItemKind)

	''' <summary>
	''' Path and kind of extra source files associated with this project but not compiled into it
	''' </summary>
	Public ReadOnly AdditionalLinkedFiles As New StringDictionary(Of ProjectItemKind)

	''' <summary>
	''' Designers
	''' </summary>
	Public ReadOnly Designers As New List(Of String)

	''' <summary>
	''' Set by GetGlobalWarnings after its first call.
	''' </summary>
	Public GlobalIssuesEmitted As Boolean

	''' <summary>
	''' Required COM libraries
	''' </summary>
	Public ReadOnly RequiredCOMLibraries As New List(Of String)

	''' <summary>
	''' True if the project is a COM+ application
	''' </summary>
	Public IsComPlusApplication As Boolean

	Public ExcludeMethodBody As Boolean

	''' <summary>
	''' Collections of public types defined in this project
	''' </summary>
	Public ReadOnly PublicTypes As New VBSymbolCollection

	''' <summary>
	''' Enum items defined in this project
	''' </summary>
	Public ReadOnly PublicEnumItems As New VBSymbolCollection

	''' <summary>
	''' List of classes in this project that have been instantiated with the New statement
	''' </summary>
	Public ReadOnly FormInstances As New VBSymbolCollection

	''' <summary>
	''' List of DataEnvironment objects defined in this project
	''' </summary>
	Public ReadOnly DataEnvironmentInstances As New StringDictionary(Of VBSymbol)

	''' <summary>
	''' List of all the fixed-length strings having been passed as ByRef parameters
	''' </summary>
	Public ReadOnly FixedLengthStringSizes As New List(Of String)

	''' <summary>
	''' Declare parameters
	''' </summary>
	Public ReadOnly DeclareSymbols As New VBSymbolCollection

	''' <summary>
	''' Global classes exposed by Class_Initialize methods
	''' </summary>
	Public ReadOnly GlobalClasses As New StringDictionary(Of VBSymbol)

	''' <summary>
	''' Symbols with warning
	''' </summary>
	Public ReadOnly SymbolWithWarnings As New Dictionary(Of VBSymbol, VB6WarningID)

	Public ReadOnly ExternalMethodOverloads As New Dictionary(Of VBSymbol, List(Of VBSymbol))

	''' <summary>
	''' Source-control elements copied from an existing output project by ReadOldSettings.
	''' Nothing when no earlier output exists.
	''' </summary>
	Private SccSettings As String

	''' <summary>
	''' Text of .vspscc file
	''' </summary>
	Private SccFileText As String

	''' <summary>
	''' Cache of project references
	''' </summary>
	Public ForcedProjectReferences As New StringDictionary(Of String)

#End Region

#Region "Public fields used for folder migration"

	''' <summary>
	''' Text of project file
	''' </summary>
	Public ProjectFileText As String

	''' <summary>
	''' Text of project user file
	''' </summary>
	Public ProjectUserFileText As String

	''' <summary>
	''' Text of Application.Designer.vb file
	''' </summary>
	Public ApplicationDesignerFileText As String

	''' <summary>
	''' Text of Application.myapp file
	''' </summary>
	Public ApplicationMyappFileText As String

	''' <summary>
	''' Text of Resources.resx file
	''' </summary>
	Public ResourcesResxFileText As String

	''' <summary>
	''' Text of Resources.Designer.vb file
	''' </summary>
	Public ResourcesDesignerFileText As String

	''' <summary>
	''' Text of Settings.Designer.vb file
	''' </summary>
	Public SettingsDesignerFileText As String

	''' <summary>
	''' Text of Settings.settings file
	''' </summary>
	Public SettingsSettingsFileText As String

	''' <summary>
	''' Text of VisualBasic6.Support.vb file
	''' </summary>
	Public VisualBasic6SupportFileText As String

	''' <summary>
	''' Text of AssemblyInfo.vb file
	''' </summary>
	Public AssemblyInfoFileText As String

	Public EventDelegates As New StringDictionary(Of VBSymbolCollection)

	Friend GlobalDelegatesEmitted As Boolean

	Friend PublicTypesInLibraries As New VBSymbolCollection

#End Region

#Region "Private fields"

	Private m_Guid As String
	''' <summary>
	''' Nothing means the dump file has not been read yet.
	''' </summary>
	Private m_ProjectDump As String = Nothing

	''' <summary>
	''' Types already handled by EnsureDllIsReferenced, mapped to their full names.
	''' </summary>
	Public ReferencedTypes As New Dictionary(Of Type, String)

	''' <summary>
	''' Symbols already visited by EnsureProjectIsReferenced. Only the key matters.
	''' </summary>
	Private checkedSymbols As New Dictionary(Of VBSymbol, Boolean)

	''' <summary>
	''' Upper-case simple names of assemblies already written. Reset at the start of each
	''' project file generation; AppendAssemblyReference relies on that reset.
	''' </summary>
	Private assemblyNames As List(Of String)
	''' <summary>
	''' Nothing until EnsureIndirectAssemblyReferences first runs. After that the walk is
	''' skipped.
	''' </summary>
	Private indirectReferencedAssemblies As List(Of Assembly)

#End Region

#Region "Nested classes"

	''' <summary>
	''' COM identifiers read from a binary-compatible executable. An empty string means that
	''' identifier wasn't found.
	''' </summary>
	Public Class ComClassInfo
		Public ClassID As String = ""
		Public InterfaceID As String = ""
		Public EventsID As String = ""
	End Class

#End Region

#Region "VBProject creation"

	''' <summary>
	''' Create a VBProject object from a file name
	''' </summary>
	Public Sub New(fileName As String, solution As VBSolution)
		Me.FileName = fileName
		Me.FilePath = Path.GetDirectoryName(fileName)
		Me.FileText = ParseHelpers.ReadTextFile(fileName, False)
		Me.Solution = solution

		' automatically add a reference to the support library
		ReferencedAssemblies.Add(ExternalObjectsHelpers.LibraryAssembly)

		' Extenders notified here see a project where only FileName, FilePath, FileText and
		' Solution are set. Name, Kind and Symbol are still unset until ParseProjectFile
		' returns.
		ExtenderManager.Notify(OperationType.ProjectRead, Me.Solution, Me, Nothing, Nothing, Nothing, Nothing)
		' Me.Name and Me.Kind are ReadOnly, yet ParseProjectFile assigns them through its
		' ByRef parameters. This works only because the call is made inside the constructor,
		' where ReadOnly fields can still be written.
		ParseProjectFile(Me.Name, Me.Kind)
		ExtenderManager.Notify(OperationType.ProjectParsed, Me.Solution, Me, Nothing, Nothing, Nothing, Nothing)
	End Sub

#End Region

#Region "Code generation"

	''' <summary>
	''' Write the source of this project to disk
	''' </summary>
	Public Sub SaveSourceFile()
		' Encoding.Default writes the text back in the system ANSI code page, not UTF-8.
		File.WriteAllText(FileName, Me.FileText, Encoding.Default)
	End Sub

#End Region

#Region "Public properties and methods"

	Public Function GetProjectItem(index As Integer) As VBProjectItem
		If index >= 0 AndAlso index < ProjectItems.Count Then Return ProjectItems(index)
		Return Nothing
	End Function

	Public Property Guid As String
		Get
			' Generated on first read and then kept. ReadOldSettings replaces it with the GUID
			' of an existing output project, so regenerating keeps the same project identity.
			If m_Guid Is Nothing Then m_Guid = System.Guid.NewGuid().ToString().ToUpper()
			Return m_Guid
		End Get
		Friend Set(value As String)
			m_Guid = value
		End Set
	End Property

	Public ReadOnly Property OutputExeFile As String
		Get
			' An explicit ExeName32 wins. Otherwise the name is built from the project Name
			' and the kind: Name "Sales" with kind ActiveXDll gives "Sales.dll" under
			' FilePath. Other kinds leave the name empty.
			Dim exeFile As String = GetProperty("ExeName32", "")
			If exeFile.Length = 0 Then
				Select Case Kind
					Case ProjectKind.Exe, ProjectKind.ActiveXExe
						exeFile = Name & ".exe"
					Case ProjectKind.ActiveXDll
						exeFile = Name & ".dll"
					Case ProjectKind.Control
						exeFile = Name & ".ocx"
				End Select
			End If
			If Not Path.IsPathRooted(exeFile) Then
				exeFile = ParseHelpers.CombinePath(FilePath, exeFile)
			End If
			Return exeFile
		End Get
	End Property

	Public ReadOnly Property OutputProjectFile As String
		Get
			If TranslateHelpers.UseCSharp Then Return OutputProjectFileCS
			Return ParseHelpers.CombinePath(OutputPath, NetName) & ".vbproj"
		End Get
	End Property

	Public ReadOnly Property OutputProjectUserFile As String
		Get
			Return OutputProjectFile & ".user"
		End Get
	End Property

	Public ReadOnly Property UsesSubMain As Boolean
		Get
			' "(None)" means no startup form. An executable with no startup form still starts
			' from Sub Main; a library does not.
			Return StartupObject = "Sub Main" OrElse (StartupObject = "(None)" AndAlso Not RenderAsDll)
		End Get
	End Property

	Public ReadOnly Property ProjectDump As String
		Get
			' Read once and cached. Later changes to the dump file are not seen.
			If m_ProjectDump Is Nothing Then
				Dim dumpFile As String = ParseHelpers.CombinePath(FilePath, "VBMP Project Dump\project.xml")
				m_ProjectDump = ParseHelpers.ReadTextFile(dumpFile, False)
			End If
			Return m_ProjectDump
		End Get
	End Property

	Public ReadOnly Property SccFileName As String
		Get
			Return OutputProjectFile & ".vspscc"
		End Get
	End Property

	Public ReadOnly Property RenderAsDll As Boolean
		Get
			Dim pragma As VBPragma = Symbol.Pragmas.Search("projectkind")
			If pragma IsNot Nothing Then
				Return pragma.Arguments(0).ToLower() = "dll"
			End If
			If Kind = ProjectKind.Exe OrElse Kind = ProjectKind.ActiveXExe Then Return False
			Return True
		End Get
	End Property

	Public ReadOnly Property NetName As String
		Get
			Return Symbol.GetTextPragma("setname", Name)
		End Get
	End Property

	Public Function GetAssemblyKeyFile(Optional ByRef delaySign As Boolean = False, Optional logErrors As Boolean = False) As String
		Dim pragma As VBPragma = Symbol.SearchPragma("AssemblyKeyFile")
		If pragma Is Nothing Then Return ""

		' TryParse sets delaySign to False whenever the second argument isn't a valid Boolean,
		' overwriting the caller's value.
		Boolean.TryParse(pragma.Arguments(1), delaySign)
		Dim keyFile As String = pragma.Arguments(0)
		' A relative or missing key file is logged and returns "", which callers treat as "do
		' not sign".
		If Not Path.IsPathRooted(keyFile) Then
			Solution.LogException(ParserMessageCategory.PragmaError,
								  "File specified in AssemblyKeyFile pragma must be an absolute path: §0", keyFile)
			Return ""
		End If
		If Not File.Exists(keyFile) Then
			Solution.LogException(ParserMessageCategory.PragmaError,
								  "File specified in AssemblyKeyFile pragma does not exist: §0", keyFile)
			Return ""
		End If
		Return keyFile
	End Function

	Public Function GetProperty(propertyName As String, Optional defaultValue As String = "") As String
		Dim value As String = Nothing
		If Properties.TryGetValue(propertyName, value) Then Return value
		' Passing Nothing as the default makes the property mandatory, so a missing key
		' throws. ParseProjectFile uses this for "Name".
		If defaultValue IsNot Nothing Then Return defaultValue
		Throw New Exception("Property " & propertyName & " not found")
	End Function

	Public Function GetItemPath(fileName As String) As String
		Dim projectDir As String = Path.GetDirectoryName(Me.FileName)
		Dim itemPath As String = ParseHelpers.CombinePath(projectDir, fileName)
		' Item paths in the .vbp are relative to the project folder. GetFullPath removes ".."
		' segments so paths compare as full paths.
		Return Path.GetFullPath(itemPath)
	End Function

	Public Function GetProjectItemByName(name As String) As VBProjectItem
		For Each item As VBProjectItem In ProjectItems
			If Functions.EqualStrings(item.Name, name) Then Return item
		Next
		Return Nothing
	End Function

	Public Function IsUpToDate() As Boolean
		Dim exeFile As String = OutputExeFile
		' A missing executable counts as out of date. So does any project file, item, item
		' resource or .res file written after it.
		If exeFile Is Nothing OrElse Not File.Exists(exeFile) Then Return False

		Dim exeDate As Date = File.GetLastWriteTime(exeFile)
		If exeDate < File.GetLastWriteTime(FileName) Then Return False

		For Each item As VBProjectItem In ProjectItems
			If exeDate < File.GetLastWriteTime(item.FileName) Then Return False
			If item.ResourceFileName IsNot Nothing AndAlso exeDate < File.GetLastWriteTime(item.ResourceFileName) Then Return False
		Next

		If Not String.IsNullOrEmpty(ResourceFileName) AndAlso exeDate < File.GetLastWriteTime(ResourceFileName) Then Return False
		Return True
	End Function

	Public Sub EnsureDllIsReferenced(type As Type)
		If type Is Nothing Then Return
		' ReferencedTypes doubles as a visited set, so each type is handled once per project.
		If ReferencedTypes.ContainsKey(type) Then Return
		ReferencedTypes.Add(type, type.FullName)

		Dim asm As Assembly = type.Assembly
		' The engine's own assembly is never added as a reference.
		If asm Is GetType(VBSolution).Assembly Then Return
		If Not ReferencedAssemblies.Contains(asm) Then ReferencedAssemblies.Add(asm)

		Dim attr As VB6ObjectAttribute = GetCustomAttribute(Of VB6ObjectAttribute)(type)

		If attr IsNot Nothing AndAlso attr.DependsOnAssemblies.Length > 0 Then
			Dim asmLocation As String = AssemblyLoader.GetLocation(asm)
			Dim asmFolder As String = Path.GetDirectoryName(asmLocation)
			' Each comma-separated dependency is first matched by simple name against the
			' assembly's own references. Only when that fails is it searched as a file beside
			' the assembly, then under the Support Files folder.
			For Each dependentName As String In attr.DependsOnAssemblies.Split(","c)
				Dim dependentPath As String = Nothing
				Dim dependentAsmName As AssemblyName = Nothing
				Dim shortName As String = Path.GetFileNameWithoutExtension(dependentName)
				For Each refName As AssemblyName In asm.GetReferencedAssemblies()
					If Functions.EqualStrings(refName.Name, shortName) Then
						dependentAsmName = refName
						Exit For
					End If
				Next
				If dependentAsmName Is Nothing Then
					dependentPath = ParseHelpers.CombinePath(asmFolder, dependentName)
					If Not File.Exists(dependentPath) Then
						dependentPath = ParseHelpers.CombinePath("..\..\..\Support Files", dependentPath)
					End If
				End If

				Dim dependentAsm As Assembly
				If dependentAsmName IsNot Nothing Then
					dependentAsm = AssemblyLoader.Load(dependentAsmName, False)
				Else
					dependentAsm = AssemblyLoader.LoadFile(dependentPath, False, False)
				End If

				If dependentAsm Is Nothing Then
					Solution.LogException(ParserMessageCategory.ReferencedProjectNotFound,
										  "Assembly §0 required by type §1 not found", dependentName, type.FullName)
				ElseIf Not ParseHelpers.IsFrameworkName(dependentAsm.FullName, True) AndAlso Not ReferencedAssemblies.Contains(dependentAsm) Then
					ReferencedAssemblies.Add(dependentAsm)
				End If
			Next
		End If

		If attr IsNot Nothing AndAlso attr.DependsOnComClasses.Length > 0 Then
			' Each COM library found is registered once in Solution.SupportDLLs, keyed by its
			' name in the support DLL folder.
			For Each className As String In attr.DependsOnComClasses.Split(","c)
				Dim comFile As String = ParseHelpers.GetFileNameFromCOMClassName(className)
				If comFile Is Nothing OrElse Not File.Exists(comFile) Then
					Solution.LogException(ParserMessageCategory.ReferencedProjectNotFound,
										  "COM library containing class §0 required by type §1 not found", className, type.FullName)
				Else
					Dim supportFile As String = Solution.GetFileNameInSupportDLLFolder(comFile)
					If Not Solution.SupportDLLs.ContainsKey(supportFile) Then
						Solution.SupportDLLs.Add(supportFile, comFile)
					End If
				End If
			Next
		End If
	End Sub

	Private Sub EnsureProjectIsReferenced(typeSymb As VBSymbol)
		If typeSymb Is Nothing Then Return
		If checkedSymbols.ContainsKey(typeSymb) Then Return
		' The symbol is marked before any check, so it is skipped on every later call whether
		' or not a reference was added.
		checkedSymbols.Add(typeSymb, False)

		Dim projSymb As VBSymbol = typeSymb.GetProjectSymbol()
		If projSymb Is Nothing Then Return
		Dim proj As VBProject = TryCast(projSymb.Value, VBProject)
		If proj Is Nothing Then Return

		For Each projRef As VBProjectReference In ProjectReferences
			' Only a Project-kind reference to the same VBProject counts as already present.
			If projRef.Kind = ProjectReferenceKind.Project AndAlso projRef.ReferencedProject Is proj Then Return
		Next

		Dim newRef As New VBProjectReference(Me, proj)
		ProjectReferences.Add(newRef)
	End Sub

#End Region

#Region "Private methods involved in migration"

	Private Sub ParsePragmaFile()
		' ensure we start with no tables
		TranslateHelpers.ResetTables(False)

		' read and parse the main pragma file name and the global one just after it
		Dim pragmaFile As String = FileName & ".pragmas"
		If Not File.Exists(pragmaFile) Then
			' try pragma file in VB6 project path
			pragmaFile = ParseHelpers.CombinePath(Path.GetDirectoryName(FileName), "VBMigrationPartner.pragmas")
		End If
		Dim pragmaText As String = ParseHelpers.ReadTextFile(pragmaFile, False) & vbCrLf
		' read global and internal pragmas
		pragmaFile = ParseHelpers.CombinePath(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "VBMigrationPartner.pragmas")
		pragmaText &= ParseHelpers.ReadTextFile(pragmaFile, False) & vbCrLf

		' look for preinclude pragmas and insert the content of the included file(s)
		pragmaText = ParseHelpers.ProcessIncludePragmas(pragmaText, "preinclude", FilePath)

		Dim lines As String() = Regex.Split(pragmaText, "\r?\n")

		' reinitialize the pragma parser
		VBPragma.SetPrefix("'##")
		Dim newPrefix As String = Nothing

		' detect positional pragmas
		Dim rxPositional As Regex = New Regex("^\s*(?<file>.+?)\s*>\s*(?<text>.+?(<==|==>|==).+?)$")

		For Each line As String In lines

			' is this is a positional pragma?
			Dim m As Match = rxPositional.Match(line)
			If m.Success Then
				Dim fn As String = m.Groups("file").Value
				Dim fileList As List(Of String) = Nothing
				' The key is the file name exactly as written. ApplyPositionalPragmas looks it
				' up with the bare file name of each item, so the key should carry no folder.
				If PositionalPragmas.TryGetValue(fn, fileList) = False Then
					fileList = New List(Of String)
					PositionalPragmas.Add(fn, fileList)
				End If

				' add the trimmed line content to the list
				fileList.Add(m.Groups("text").Value)
				Continue For
			ElseIf line.Trim.StartsWith(VBPragma.Prefix) = False Then
				' skip all lines that aren't pragmas
				Continue For
			End If

			' is this is a regular pragma?
			Dim pragma As VBPragma = New VBPragma(line.Trim, Nothing)
			If pragma.IsValid = False Then Continue For
			Select Case pragma.Name
				Case "setpragmaprefix"
					' the actual prefix will be set AFTER the entire file has been parsed
					newPrefix = "'" & pragma.Arguments(0)
				' SetLanguage is applied at once instead of being stored, so the target
				' language is already set before any item is parsed.
				Case "setlanguage"
					ProcessPragma(pragma, False)
				Case "addlibrarypath"
					Try
						TranslateHelpers.AddLibraryPathPragmas.Add(pragma)
						TranslateHelpers.ParseAssembliesInFolders(pragma.Arguments(0), CBool(pragma.Arguments(1)), pragma.Arguments(2))
					Catch ex As Exception
						Solution.LogWarning(ParserMessageCategory.PragmaWarning, "Unable to parse assemblies in path §0", pragma.Arguments(0))
					End Try
				Case "importtypelib"
					Dim tlbName As String = Path.GetFileName(pragma.Arguments(0)).ToLower
					Dim oldPragma As VBPragma = Nothing
					If TranslateHelpers.ImportTypeLibPragmas.TryGetValue(tlbName, oldPragma) = False Then
						TranslateHelpers.ImportTypeLibPragmas.Add(tlbName, pragma)
					ElseIf pragma.Arguments(1) <> oldPragma.Arguments(1) Then
						Solution.LogWarning(ParserMessageCategory.PragmaWarning, "Different ImportTypeLib pragmas applied to same type library have been found")
					End If
				Case "applyrenamerules"
					Solution.ProcessApplyRenameRules(pragma)
				Case "precommand"
					' Precommands run during parsing, so only the VB6-side placeholders are
					' expanded. Output placeholders need OutputPath and NetName, which are not
					' available yet.
					Dim cmdText As String = Me.ReplacePragmaPlaceholders(pragma.Arguments(0), False)
					RunExternalCommand(cmdText)
				Case "setoption"
					' CBool throws on a non-Boolean second argument, and nothing here catches
					' it.
					Dim optValueArgument As Boolean = CBool(pragma.Arguments(1))
					If Functions.IsAnyOf(pragma.Arguments(0), "ExcludeMethodBody") Then
						ExcludeMethodBody = optValueArgument
					End If
				Case Else
					PreparsedPragmas.Add(pragma)
			End Select
		Next

		' The new prefix only affects text parsed after this point, such as source files, not
		' the lines already read above.
		If String.IsNullOrEmpty(newPrefix) = False Then
			VBPragma.SetPrefix(newPrefix)
		End If
	End Sub

	Public Sub RunExternalCommand(cmdText As String)
		Try
			Solution.LogInfo("Running external command: §0", cmdText)
			ParseHelpers.ShellAndWait(cmdText, AppWinStyle.NormalFocus)

		Catch ex As Exception
			Solution.LogException(ParserMessageCategory.PragmaError, "Error while running external command: §0", ex.Message)
		End Try
	End Sub

	Public Function ReplacePragmaPlaceholders(text As String, postMigration As Boolean) As String
		' Placeholders match case-insensitively, so "${vb6projectpath}" is replaced as well.
		text = Regex.Replace(text, "\${VB6ProjectFile}", FileName, RegexOptions.IgnoreCase)
		text = Regex.Replace(text, "\${VB6ProjectPath}", FilePath, RegexOptions.IgnoreCase)
		If postMigration Then
			Dim dotNetProjectPath As String = Path.GetDirectoryName(OutputProjectFile)
			text = Regex.Replace(text, "\${ProjectName}", NetName, RegexOptions.IgnoreCase)
			text = Regex.Replace(text, "\${ProjectFile}", OutputProjectFile, RegexOptions.IgnoreCase)
			text = Regex.Replace(text, "\${ProjectPath}", dotNetProjectPath, RegexOptions.IgnoreCase)
		End If
		Return text
	End Function

	''' <summary>
	''' Read the project file before migration, and update ProjectName and StartupObject
	''' </summary>
	Private Sub ParseProjectFile(ByRef projectName As String, ByRef projectKind As ProjectKind)
		' parse all properties defined in the migration pragma file
		ParsePragmaFile()

		' These four libraries are always referenced, whatever the .vbp lists.
		ProjectReferences.Add(New VBProjectReference(Me, "VBA"))
		ProjectReferences.Add(New VBProjectReference(Me, "VBRUN"))
		ProjectReferences.Add(New VBProjectReference(Me, "VB"))
		ProjectReferences.Add(New VBProjectReference(Me, "stdole"))

		' create a regular expression to extract values
		Const expression As String = "^\s*Reference\s*=\s*\*\\G{(?<refguid>.*?)}#(?<version>.+?)#(?<lcid>.+?)#(?<filename>.+?)#(?<name>.*?)$|" & _
	  "^\s*(Reference|Object)\s*=\s*\*\\A(?<refproject>.+?)$|" & _
	  "^\s*Object\s*=\s*{(?<objguid>.*?)}#(?<objversion>.+?)#(?<objlcid>.+?);\s*(?<objname>.*?)$|" & _
	  "^\s*Form\s*=\s*(?<form>.+)$|" & _
	  "^\s*Class\s*=\s*(?<classname>.+?)\s*;\s*(?<class>.+)$|" & _
	  "^\s*Module\s*=\s*(?<modulename>.+?)\s*;\s*(?<module>.+)$|" & _
	  "^\s*UserControl\s*=\s*(?<usercontrol>.+)$|" & _
	  "^\s*PropertyPage\s*=\s*(?<propertypage>.+)$|" & _
	  "^\s*UserDocument\s*=\s*(?<userdocument>.+)$|" & _
	  "^\s*Designer\s*=\s*(?<designer>.+)$|" & _
	  "^\s*(?<propname>[^ =]+)\s*=\s*(?<propvalue>.+)$|" & _
	  "^\s*(?<section>\[.+\])$"
		Dim text As String = PreProcessCode(FileText, True)

		' process code lines
		For Each line As String In text.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

			' analyze the current line
			Dim m As Match = Regex.Match(line, expression, RegexOptions.IgnoreCase)
			Dim prjItem As VBProjectItem = Nothing

			If m.Groups("refguid").Success Then
				' this is a type library reference
				Dim refFileName As String = m.Groups("filename").Value
				Dim fullname As String = m.Groups("name").Value
				' A name ending in "#" means the lazy filename group stopped at a "#" that
				' belongs to the file field. The rest, minus the trailing "#", is put back on
				' the file name and the name is left empty. For example, filename "a.tlb" with
				' name "2#" becomes file "a.tlb#2" with an empty name.
				If fullname.EndsWith("#") Then
					refFileName &= "#" & fullname.Substring(0, fullname.Length - 1)
					fullname = ""
				End If
				Dim projRef As VBProjectReference = New VBProjectReference(Me, m.Groups("refguid").Value, m.Groups("version").Value, m.Groups("lcid").Value, refFileName, fullname)
				' Unnamed references are dropped. stdole is dropped because it was already
				' added among the implicit references above.
				If String.IsNullOrEmpty(projRef.Name) = False AndAlso projRef.Name <> "stdole" Then
					Me.ProjectReferences.Add(projRef)
				End If

			ElseIf m.Groups("refproject").Success Then
				' this is a reference to another project in same solution
				Me.ReferencedProjects.Add(m.Groups("refproject").Value)

			ElseIf m.Groups("objguid").Success Then
				' this is a COM library (usually not present nor referenced by this project)
				AddControlLibraryReference(m.Groups("objguid").Value, m.Groups("objversion").Value, m.Groups("objlcid").Value, m.Groups("objname").Value)

			ElseIf m.Groups("form").Success Then
				' this is a form
				Dim formName As String = GetItemPath(m.Groups("form").Value)
				prjItem = New VBProjectItem(formName, ProjectItemKind.Form, Me)

			ElseIf m.Groups("class").Success Then
				' this is a class module
				Dim className As String = GetItemPath(m.Groups("class").Value)
				prjItem = New VBProjectItem(className, ProjectItemKind.Class, Me)
				prjItem.CandidateName = m.Groups("classname").Value

			ElseIf m.Groups("module").Success Then
				' this is a basic module
				Dim moduleName As String = GetItemPath(m.Groups("module").Value)
				prjItem = New VBProjectItem(moduleName, ProjectItemKind.Module, Me)
				prjItem.CandidateName = m.Groups("modulename").Value

			ElseIf m.Groups("usercontrol").Success Then
				' this is a User Control
				Dim ctlName As String = GetItemPath(m.Groups("usercontrol").Value)
				prjItem = New VBProjectItem(ctlName, ProjectItemKind.UserControl, Me)

			ElseIf m.Groups("propertypage").Success Then
				' this is a Property Page
				Dim pageName As String = GetItemPath(m.Groups("propertypage").Value)
				prjItem = New VBProjectItem(pageName, ProjectItemKind.PropertyPage, Me)

			ElseIf m.Groups("userdocument").Success Then
				' this is a user document
				Dim userDocName As String = GetItemPath(m.Groups("userdocument").Value)
				prjItem = New VBProjectItem(userDocName, ProjectItemKind.UserDocument, Me)

			ElseIf m.Groups("designer").Success Then
				' this is a designer
				Dim designerName As String = GetItemPath(m.Groups("designer").Value)
				Dim designerGuid As String = Nothing
				ParseHelpers.GetProjectItemName(designerName, designerGuid)
				' Only that designer GUID becomes a project item. Every other designer is just
				' listed in Designers and later reported by GetGlobalWarnings.
				If designerGuid = "C0E45035-5775-11D0-B388-00A0C9055D8E" Then
					' this is a DataEnvironment designer
					prjItem = New VBProjectItem(designerName, ProjectItemKind.DataEnvironment, Me)
				Else
					Designers.Add(designerName)
				End If

			ElseIf m.Groups("propname").Success Then
				' this is project property
				Dim key As String = m.Groups("propname").Value
				Dim value As String = m.Groups("propvalue").Value
				' values can be only be strings with double quotes stripped
				value = Functions.DeleteDelimiters(value, """", Nothing)
				' The first occurrence of a property wins and later duplicates are ignored.
				If Properties.ContainsKey(key) = False Then
					Properties.Add(key, value)
				Else
					VB6SpecialMethods.ConditionalBreak(1)
				End If

			ElseIf m.Groups("section").Success Then
				' found a section in project file; ignore rest of file content
				Exit For
			End If

			' is this is a project item?
			If prjItem IsNot Nothing Then
				' get the project item name
				m = Regex.Match(line, "=(?<name>.+?);")
				' The item name is the text between "=" and ";". "Class=Customer;
				' Customer.cls" gives "Customer". Form lines have no ";", so their Name stays
				' as VBProjectItem set it.
				If m.Success Then prjItem.Name = m.Groups("name").Value.Trim
				' add the Item to the collection
				Me.ProjectItems.Add(prjItem)
			End If

		Next

		' additional informations on project

		projectName = GetProperty("Name", Nothing)
		' An unknown or missing Type falls back to the ExeName32 extension: a DLL-like name
		' gives ActiveXDll, ".exe" gives ActiveXExe, and anything else gives Exe.
		Select Case GetProperty("Type", "").ToLower
			Case "exe"
				projectKind = ProjectKind.Exe
			Case "oledll"
				projectKind = ProjectKind.ActiveXDll
			Case "oleexe"
				projectKind = ProjectKind.ActiveXExe
			Case "control"
				projectKind = ProjectKind.Control
			Case Else
				' gracefully accept .dll files for backward compatibility
				Dim exeFileName As String = GetProperty("ExeName32", "").ToLower
				If Functions.IsDllFile(exeFileName) Then
					projectKind = ProjectKind.ActiveXDll
				ElseIf exeFileName.EndsWith(".exe") Then
					projectKind = ProjectKind.ActiveXExe
				Else
					projectKind = ProjectKind.Exe
				End If
		End Select

		' get the default .res file, if any
		Dim resFile As String = GetProperty("ResFile32", "")
		If resFile.Length > 0 Then ResourceFileName = GetItemPath(resFile)

		' get startup object, if any
		StartupObject = GetProperty("Startup", "")

		' create VBSymbol for the project
		Me.Symbol = New VBSymbol(Me.Name, Nothing, Nothing, SymbolKind.Project, SymbolScope.[Global], SymbolModifiers.None, Nothing)
		' Value links the symbol back to this project, so EnsureProjectIsReferenced can get
		' the VBProject from any symbol's project symbol.
		Me.Symbol.Value = Me
		Me.Symbol.Pragmas.AddRange(PreparsedPragmas)

	End Sub

	Friend Sub ProcessPragma(pragma As VBPragma, codeGenerationStep As Boolean, Optional prjItem As VBProjectItem = Nothing)
		Select Case pragma.Name
			Case "setlanguage"
				' handle a request to change the target language from now on
				Dim csTarget As String = pragma.Arguments(1)
				' An empty second argument keeps the current VSTarget.
				If csTarget.Length = 0 Then csTarget = TranslateHelpers.VSTarget
				TranslateHelpers.SetTargetLanguage(pragma.Arguments(0), csTarget)

			Case "adddisposabletype"
				If prjItem Is Nothing Then
					' use the first projitem if we don't know where to lookup
					If ProjectItems.Count = 0 Then Exit Select
					prjItem = ProjectItems(0)
				End If

				Dim symb As VBSymbol = prjItem.FindSymbol(pragma.Arguments(0), Nothing, True, Nothing, "")
				If symb IsNot Nothing Then
					' this is a class implementing IDisposable
					symb.SetModifiers(SymbolModifiers.Disposable)
				ElseIf codeGenerationStep Then
					' there is, though, no guarantee that we have already found and parsed
					' the corresponding class, so warn the user only during code generation
					Solution.LogWarning(ParserMessageCategory.PragmaWarning, "Unresolved type in pragma: §0", pragma.Text)
				End If

			Case "addreference"
				If codeGenerationStep = False Then Exit Select

				Dim asmName As String = pragma.Arguments(0)
				AddAssemblyReference(asmName)

			Case "addsourcefile"
				If codeGenerationStep = False Then Exit Select

				Dim sourceName As String = pragma.Arguments(0)
				Dim linkSource As Boolean = CBool(pragma.Arguments(1))
				If LicenseInfo.Current.IsTrial Then
					Solution.LogException(ParserMessageCategory.PragmaError,
										  "§0 pragmas not allowed in VB Migration Partner trial edition",
										  "addsourcefile")
				ElseIf Path.IsPathRooted(sourceName) = False Then
					Solution.LogException(ParserMessageCategory.PragmaError,
										  "Argument of §0 pragma must be an absolute path: §1",
										  "addsourcefile", sourceName)
				ElseIf File.Exists(sourceName) = False Then
					Solution.LogException(ParserMessageCategory.PragmaError,
										  "Argument §0 pragma is a nonexistent file: §1",
										  "addsourcefile", sourceName)
				Else
					' an extra source file to compile into the target project
					Dim itemKind As ProjectItemKind = TranslateHelpers.GuessProjectItemKind(sourceName)
					If linkSource Then
						AdditionalLinkedFiles.Add(sourceName, itemKind)
					Else
						AdditionalSourceFiles.Add(sourceName, itemKind)
					End If

				End If

			Case "adddatafile"
				If codeGenerationStep = False Then Exit Select
				Dim dataName As String = pragma.Arguments(0)
				' The path must be relative because the same relative path is reused both
				' inside the output folder and as the <Content> item name.
				If Path.IsPathRooted(dataName) Then
					Solution.LogException(ParserMessageCategory.PragmaError,
										  "Argument of §0 pragma can't be an absolute path: §1",
										  "adddatafile", dataName)
					Exit Select
				End If

				' add an existing data file to the migrated project
				Dim projectPath As String = Me.FilePath
				Dim dataFolder As String = ParseHelpers.CombinePath(projectPath, Path.GetDirectoryName(dataName))
				Dim pattern As String = Path.GetFileName(dataName)
				' The file part may hold wildcards. "Data\*.mdb" adds every .mdb in the
				' project's Data folder. Substring strips the project folder and its
				' separator, so "C:\App\Data\a.mdb" is stored as "Data\a.mdb".
				For Each fname As String In Directory.GetFiles(dataFolder, pattern)
					' copy all files matching the pattern of filename
					Dim newFile As String = fname.Substring(projectPath.Length + 1)
					Me.DataFiles.Add(newFile)
				Next

			Case "addimports"
				If codeGenerationStep Then Exit Select

				Dim nsName As String = pragma.Arguments(0)
				If Me.ImportedNamespaces.ContainsKey(nsName) = False Then
					' The first AddImports for a namespace wins. Namespaces stored with True
					' are skipped when GenerateProjectFile writes project-level imports.
					Me.ImportedNamespaces.Add(nsName, CBool(pragma.Arguments(1)))
				End If

			Case "addprojectreference"
				If codeGenerationStep = False Then Exit Select

				Dim projFile As String = pragma.Arguments(0)
				Dim version As String = pragma.Arguments(1)

				If Path.IsPathRooted(projFile) = False Then
					' the filename is relative to the current project path
					projFile = ParseHelpers.CombinePath(FilePath, projFile)
				End If
				If File.Exists(projFile) = False Then
					Solution.LogException(ParserMessageCategory.PragmaError,
										  "Project file §0 not found",
										  projFile)
					Exit Select
				End If

				' add to cache, to avoid discarding reference to project during solution parsing
				If ForcedProjectReferences.ContainsKey(projFile) = False Then
					ForcedProjectReferences.Add(projFile, version)
				End If
				If Solution.ForcedProjectReferences.ContainsKey(projFile) = False Then
					Solution.ForcedProjectReferences.Add(projFile, version)
				End If

		End Select
	End Sub

	Public Sub AddAssemblyReference(asmName As String)
		Dim asm As Assembly = Nothing
		If Path.IsPathRooted(asmName) Then
			asm = AssemblyLoader.LoadFile(asmName, False, False)
		Else
			asm = AssemblyLoader.Load(asmName, False)
		End If
		If asm Is Nothing Then
			Solution.LogException(ParserMessageCategory.ReferencedProjectNotFound,
								  "Failed to add a reference to assembly '§0'", asmName)
		Else
			If ReferencedAssemblies.Contains(asm) = False Then
				ReferencedAssemblies.Add(asm)
			End If
			ExplicitlyReferencedAssemblies.Add(asm)
		End If
	End Sub

	Public Sub ApplyPositionalPragmas()
		Dim rxPositional As Regex = New Regex("^\s*(?<search>.+?)\s*(?<dir><==|==>|==)\s*(?<pragma>.+?)$")
		For Each item As VBProjectItem In ProjectItems
			Dim fn As String = Path.GetFileName(item.FileName)
			Dim fileList As List(Of String) = Nothing
			If PositionalPragmas.TryGetValue(fn, fileList) = False Then Continue For

			Dim content As String = item.FileText
			For Each matchText As String In fileList
				Dim m As Match = rxPositional.Match(matchText)
				Dim search As String = m.Groups("search").Value
				Dim replace As String = m.Groups("pragma").Value & ControlChars.CrLf
				Dim direction As String = m.Groups("dir").Value

				' The search text is escaped and matched case-insensitively anywhere in a
				' line. Only the first matching line is used.
				Dim textMatch As Match = Regex.Match(content,
					"(?<=^|\n).*?" & Regex.Escape(search) & ".*?\r?\n", RegexOptions.IgnoreCase)
				If Not m.Success OrElse Not textMatch.Success Then Continue For

				Dim index As Integer = textMatch.Index
				If direction = "==>" Then
					index += textMatch.Length
				ElseIf direction = "==" Then
					content = content.Substring(0, index) & content.Substring(index + textMatch.Length)
				End If

				content = content.Substring(0, index) & replace & content.Substring(index)
				item.UsesPositionalPragmas = True
			Next
			item.FileText = content
			item.IsModified = False
		Next
	End Sub

	Friend Function PreProcessCode(text As String, isHiddenCode As Boolean) As String
		If VBPragma.PragmasAreDisabled Then Return text

		For Each pragma As VBPragma In PreparsedPragmas
			If pragma.Name = "preprocess" AndAlso isHiddenCode = pragma.GetBooleanArgument(3) Then
				text = TranslateHelpers.ProcessCode(text, pragma)
			End If
		Next
		Return text
	End Function

	''' <summary>
	''' Add a control library that has been already translated to .NET
	''' </summary>
	Private Sub AddControlLibraryReference(libGuid As String, version As String, lcid As String, libFileName As String)
		Dim typeLibPath As String = ParseHelpers.GetTypelibFriendlyName(libFileName, libGuid, version, lcid, Me)
		If String.IsNullOrEmpty(typeLibPath) Then Solution.LogWarning(ParserMessageCategory.UnknownSymbolWarning,
															  "Unable to detect the path of §0 type library", libFileName)
		' Partially translated libraries keep their full GUID, version and LCID. Known
		' libraries are referenced by path. Anything else goes to ObjectReferences, where
		' ResolveProjectReferences may turn it into a reference to a control project.
		If TranslateHelpers.IsPartiallyTranslatedTypeLibrary(typeLibPath) Then
			Me.ProjectReferences.Add(New VBProjectReference(Me, libGuid, version, lcid, libFileName, typeLibPath))
		ElseIf typeLibPath IsNot Nothing AndAlso TranslateHelpers.IsKnownTypeLibrary(typeLibPath, False) Then
			Me.ProjectReferences.Add(New VBProjectReference(Me, typeLibPath))
		Else
			' we should handle referenced files that were not type libraries
			ObjectReferences.Add(libFileName)
		End If
	End Sub

#End Region

#Region "Parsing steps"

	Public Sub ParseStatements()
		Solution.LogInfo("Parsing project §0", FileName)
		For Each item As VBProjectItem In ProjectItems
			item.ParseStatements()
		Next
		ExtenderManager.Notify(OperationType.ProjectParseStatementsCompleted, Solution, Me, Nothing, Nothing, Nothing, Nothing)

		' remove items whose name is invalid
		For i As Integer = ProjectItems.Count - 1 To 0 Step -1
			' Items whose symbol name contains "§" are dropped after parsing. The loop runs
			' backward so RemoveAt does not skip the following item.
			If ProjectItems(i).Symbol.Name.Contains("§") Then
				ProjectItems.RemoveAt(i)
			End If
		Next
	End Sub

	Public Sub CreateVBLibrarySymbols()
		For Each projRef As VBProjectReference In ProjectReferences
			If projRef.Kind = ProjectReferenceKind.VBLibrary Then
				projRef.CreateSymbols()
			End If
		Next
	End Sub

	Public Sub CreateProjectReferenceSymbols()
		' References are resolved first, so type library references replaced by project
		' references get project symbols.
		ResolveProjectReferences()
		For Each projRef As VBProjectReference In ProjectReferences
			If projRef.Kind <> ProjectReferenceKind.VBLibrary AndAlso projRef.Kind <> ProjectReferenceKind.Unknown Then
				projRef.CreateSymbols()
			End If
		Next
		ExtenderManager.Notify(OperationType.ProjectCreateProjectReferencesCompleted, Solution, Me, Nothing, Nothing, Nothing, Nothing)
	End Sub

	Private Sub ResolveProjectReferences()
		' map executable names to projects in the solution
		Dim projectsByExe As New StringDictionary(Of VBProject)
		For Each proj As VBProject In Solution.Projects
			Dim exeName As String = Path.GetFileName(proj.OutputExeFile)
			projectsByExe.Add(exeName, proj)
		Next

		' replace type library references with project references
		For i As Integer = ProjectReferences.Count - 1 To 0 Step -1
			Dim projRef As VBProjectReference = ProjectReferences(i)
			If projRef.Kind = ProjectReferenceKind.TypeLib Then
				Dim refProject As VBProject = Nothing
				' A type library whose file name matches another project's output becomes a
				' project reference, unless that project is a plain Exe. The loop runs
				' backward, and new references go to the end, beyond the loop range.
				If projectsByExe.TryGetValue(Path.GetFileName(projRef.FileName), refProject) AndAlso refProject.Kind <> ProjectKind.Exe Then
					ProjectReferences.RemoveAt(i)
					ProjectReferences.Add(New VBProjectReference(Me, refProject))
				End If
			End If
		Next

		' replace control references with project references
		For i As Integer = ObjectReferences.Count - 1 To 0 Step -1
			Dim objRef As String = ObjectReferences(i)
			Dim refProject As VBProject = Nothing
			' Only Control projects replace an entry in ObjectReferences.
			If projectsByExe.TryGetValue(Path.GetFileName(objRef), refProject) AndAlso refProject.Kind = ProjectKind.Control Then
				ObjectReferences.RemoveAt(i)
				ProjectReferences.Add(New VBProjectReference(Me, refProject))
			End If
		Next

		' add references to other projects in the same solution
		For Each refPath As String In ReferencedProjects
			Dim fullPath As String = ParseHelpers.CombinePath(FilePath, refPath)
			For Each proj As VBProject In Solution.Projects
				' Full paths are compared as exact strings.
				If proj.FileName = fullPath Then
					Dim projRef As New VBProjectReference(Me, proj)
					ProjectReferences.Add(projRef)
					Exit For
				End If
			Next
		Next
	End Sub

	Public Sub ResolveSymbolTypes()
		For Each item As VBProjectItem In ProjectItems
			item.ResolveSymbolTypes()
		Next
		ExtenderManager.Notify(OperationType.ProjectResolveSymbolTypesCompleted, Solution, Me, Nothing, Nothing, Nothing, Nothing)
	End Sub

	Public Sub ParseExpressions()
		For Each pragma As VBPragma In PreparsedPragmas
			ProcessPragma(pragma, False)
		Next
		AnalyzeCompatibleExecutable()
		For Each item As VBProjectItem In ProjectItems
			item.ParseExpressions()
		Next
		ExtenderManager.Notify(OperationType.ProjectParseExpressionsCompleted, Solution, Me, Nothing, Nothing, Nothing, Nothing)
	End Sub

	Public Function FindPublicSymbol(name As String) As VBSymbol
		Dim symb As VBSymbol = Nothing
		For Each item As VBProjectItem In ProjectItems
			' Only modules are searched, so public members of classes and forms are never
			' found here.
			If item.Kind = ProjectItemKind.Module AndAlso item.PublicSymbols.TryGetValue(name, symb, False) Then
				Return symb
			End If
		Next
		Return Nothing
	End Function

	Public Function GetProjectReferenceFromType(type As Type) As VBProjectReference
		If type Is Nothing Then Return Nothing
		For Each projRef As VBProjectReference In ProjectReferences
			If projRef.InteropAssembly Is type.Assembly Then Return projRef
		Next
		Return Nothing
	End Function

	Public Sub Convert()
		Solution.LogInfo("Converting project §0", FileName)
		' A stale executable only produces a warning, and conversion goes on.
		If Not IsUpToDate() Then
			Solution.LogWarning(ParserMessageCategory.OutdatedProjectWarning, "Project executable isn't up-to-date. One or more parsing errors might occur.")
		End If

		For Each pragma As VBPragma In PreparsedPragmas
			ProcessPragma(pragma, True)
		Next

		' Must come before GenerateResourcesDesigner, which runs ResGen on the temporary .resx
		' files this call leaves in the current directory.
		ResourcesResxFileText = GenerateResourcesResx()

		For Each item As VBProjectItem In ProjectItems
			item.Convert()
		Next

		ProjectFileText = GenerateProjectFile()
		ProjectUserFileText = GenerateProjectUserFile()
		ApplicationDesignerFileText = GenerateApplicationDesigner()
		ApplicationMyappFileText = GenerateApplicationMyapp()
		ResourcesDesignerFileText = GenerateResourcesDesigner()
		SettingsDesignerFileText = GenerateSettingsDesigner()
		SettingsSettingsFileText = GenerateSettingsSettings()
		VisualBasic6SupportFileText = GenerateVisualBasic6Support()
		AssemblyInfoFileText = GenerateAssemblyInfo()
		ExtenderManager.Notify(OperationType.ProjectConvertCompleted, Solution, Me, Nothing, Nothing, Nothing, Nothing)
	End Sub

#End Region

#Region "Warnings"

	Public Function GetGlobalWarnings() As String
		' Only the first call returns text, so the warnings region is emitted once per
		' project.
		If GlobalIssuesEmitted Then Return ""
		GlobalIssuesEmitted = True

		Dim text As String = ""
		For Each designerFile As String In Designers
			Dim designerGuid As String = Nothing
			Dim itemName As String = ParseHelpers.GetProjectItemName(designerFile, designerGuid)
			text &= VBWarning.GetRemarkText(Symbol, CType(760, VB6WarningID), 0, itemName, designerFile)
		Next

		For Each key As String In LocalizedResourceFiles.Keys
			text &= VBWarning.GetRemarkText(Symbol, CType(1060, VB6WarningID), 0, key)
		Next

		For Each projRef As VBProjectReference In ProjectReferences
			If projRef.Kind = ProjectReferenceKind.TypeLib AndAlso GetCustomAttribute(Of ImportedFromTypeLibAttribute)(projRef.InteropAssembly) IsNot Nothing Then
				text &= VBWarning.GetRemarkText(Symbol, CType(1761, VB6WarningID), 0, projRef.Name)
			End If
		Next

		For Each projRef As VBProjectReference In ProjectReferences
			If projRef.Kind = ProjectReferenceKind.TypeLib AndAlso Not projRef.Symbol.TestModifiers(SymbolModifiers.Referenced) Then
				text &= VBWarning.GetRemarkText(Symbol, CType(2033, VB6WarningID), 0, projRef.Name)
			End If
		Next

		If text.Length > 0 Then
			text = TranslateHelpers.GenerateRegion("Global migration warnings", text)
		End If
		Return text
	End Function

	Public Function GetWarnings(Optional filter As WarningKind = WarningKind.All) As VBWarning()
		Dim warnings As New List(Of VBWarning)
		For Each item As VBProjectItem In ProjectItems
			warnings.AddRange(item.GetWarnings(filter))
		Next
		Return warnings.ToArray()
	End Function

	Public Function GetWarningGroups(Optional filter As WarningKind = WarningKind.All) As Dictionary(Of String, List(Of VBWarning))
		Dim groups As New Dictionary(Of String, List(Of VBWarning))
		For Each item As VBProjectItem In ProjectItems
			Dim itemGroups As Dictionary(Of String, List(Of VBWarning)) = item.GetWarningGroups(filter)
			For Each kvp As KeyValuePair(Of String, List(Of VBWarning)) In itemGroups
				Dim list As List(Of VBWarning) = Nothing
				If Not groups.TryGetValue(kvp.Key, list) Then
					list = New List(Of VBWarning)
					groups.Add(kvp.Key, list)
				End If
				' Groups with the same key from different items are merged into one list.
				list.AddRange(kvp.Value)
			Next
		Next
		Return groups
	End Function

#End Region

End Class
