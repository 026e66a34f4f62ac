Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Imports DorteTia.VB6Library

Partial Public Class VBProject

#Region "Public fields"

	''' <summary>
	''' A fresh random GUID for each instance unless AnalyzeCompatibleExecutable replaces it with
	''' the GUID read from the compatible executable's type library. It is emitted as the assembly
	''' Guid attribute in AssemblyInfo.
	''' </summary>
	Public TypeLibGuid As String = System.Guid.NewGuid().ToString
	''' <summary>
	''' Defaults to 1.0 and is overwritten with the major and minor version found in the compatible
	''' executable's type library.
	''' </summary>
	Public TypeLibVersion As New Version(1, 0)
	''' <summary>
	''' Keyed by class name with the "Class" suffix removed (enums and value types use their own
	''' name), and filled only by AnalyzeCompatibleExecutable. A non-empty dictionary makes
	''' MustPreserveCompatibility true, which sets ComInterop in the generated project.
	''' </summary>
	Public ComClassInfos As New StringDictionary(Of ComClassInfo)

	''' <summary>
	''' A relative name, so it resolves against the process's current directory. The ResToResx tool
	''' writes it, GenerateResourcesResx reads it, and ResGen later consumes it.
	''' </summary>
	Friend Shared TempResxFile As String = "_temp.resx"
	''' <summary>
	''' Matches the main temporary resx and its culture variants, such as "_temp.fr.resx", so that
	''' one delete call or one directory scan covers them all.
	''' </summary>
	Friend Shared TempResxPattern As String = "_temp*.resx"

#End Region

#Region "Public properties"

	''' <summary>
	''' OutputProjectFile returns this path instead of the .vbproj path when UseCSharp is set, so
	''' SccFileName and the user-file name follow the language too.
	''' </summary>
	Friend ReadOnly Property OutputProjectFileCS As String
		Get
			Return ParseHelpers.CombinePath(OutputPath, NetName) & ".csproj"
		End Get
	End Property

	''' <summary>
	''' Used only by the C# support-file generator, and only together with RenderAsDll.
	''' </summary>
	Public ReadOnly Property UsesSubMainCC As Boolean
		Get
			' The last term makes this true for every non-DLL project. For a DLL it is true only
			' when StartupObject is "Sub Main", since the "(None)" term also requires a non-DLL.
			' Example: an EXE whose startup is "frmMain" gives True, while a DLL with "(None)"
			' gives False.
			Return Me.StartupObject = "Sub Main" OrElse (Me.StartupObject = "(None)" AndAlso Me.RenderAsDll = False) OrElse Not RenderAsDll
		End Get
	End Property

#End Region

#Region "Writing the project"

	''' <summary>
	''' Expects Convert to have run already, because it writes the cached *FileText fields and only
	''' regenerates the project file.
	''' </summary>
	Public Sub Write(Optional outDir As String = Nothing)
		If outDir Is Nothing Then outDir = OutputPath
		OutputPath = outDir
		' Generated once up front so ProjectFileText is current even when the output folder is
		' new. The existing-folder branch regenerates it after ReadOldSettings.
		ProjectFileText = GenerateProjectFile()

		If Directory.Exists(outDir) Then
			' Must run before the folder is emptied, because it reads the previous project file to
			' keep its Guid and Scc settings. The regeneration on the next line puts those values
			' into the new project text.
			ReadOldSettings()
			ProjectFileText = GenerateProjectFile()
			Solution.LogInfo("Deleting contents of directory §0", outDir)
			' The log message states that this empties outDir, so any file that was in the output
			' folder and is not regenerated below is lost.
			TranslateHelpers.DirectoryDelete(outDir, True, 1)
		Else
			Solution.LogInfo("Creating directory §0", outDir)
			Directory.CreateDirectory(outDir)
		End If

		Dim fileEncoding As Encoding = Encoding.UTF8
		' The project file starts as UTF-8, and DebugHelpers may replace that encoding. The same
		' encoding is reused for app.config.
		fileEncoding = DebugHelpers.ProjectFileEncoding(fileEncoding)
		Solution.WriteTextFile(OutputProjectFile, ProjectFileText, "project file", fileEncoding)
		Solution.WriteTextFile(OutputProjectUserFile, ProjectUserFileText, "project user file", Nothing)
		' SccFileText is only set by ReadOldSettings, so a .vspscc file is written only when a
		' previous output project had one.
		If Not String.IsNullOrEmpty(SccFileText) Then
			Solution.WriteTextFile(SccFileName, SccFileText, "project .vspscc file", Nothing)
		End If

		' GenerateAppConfigFile returns an empty string unless the target is .NET v4.0 or v4.5.
		' GenerateProjectFile removes the app.config item in the same case, so the file and the
		' project entry stay in step.
		Dim appConfig As String = GenerateAppConfigFile()
		If appConfig.Length > 0 Then
			Dim appConfigFile As String = Path.Combine(OutputPath, "app.config")
			Solution.WriteTextFile(appConfigFile, appConfig, "app.config", fileEncoding)
		End If

		' Each project item writes its own code, designer and resource files into the same output
		' root.
		For Each item As VBProjectItem In ProjectItems
			item.Write(outDir)
		Next

		' Writes the My Project or Properties folder and copies the AddSourceFile files; runs
		' after the items so that folder exists in the output root.
		WriteFilesInProjectFolder(outDir)

		' copy the key file, if any
		Dim delaySign As Boolean = False
		Dim keyFile As String = Me.GetAssemblyKeyFile(delaySign, False)
		If keyFile.Length > 0 AndAlso Not TranslateHelpers.FileCopy(keyFile, Path.Combine(OutputPath, Path.GetFileName(keyFile))) Then
			Solution.LogException(ParserMessageCategory.FileTransferError, "Unable to copy §0 file", keyFile)
		End If

		' copy data files
		For Each dataFile As String In DataFiles
			' Each data file has its own Try, so one failed copy is logged and the loop goes on.
			' Entries are paths relative to the VB6 project folder, and the same relative path is
			' rebuilt under OutputPath. Example: "data\a.mdb" goes from <vb6dir>\data\a.mdb to
			' <out>\data\a.mdb, and the data folder is created first.
			Try
				Dim sourceFile As String = GetItemPath(dataFile)
				Dim targetFile As String = ParseHelpers.CombinePath(OutputPath, dataFile)
				Dim targetDir As String = Path.GetDirectoryName(targetFile)
				If Not Directory.Exists(targetDir) Then
					Solution.LogInfo("Creating data directory '§0'", targetDir)
					Directory.CreateDirectory(targetDir)
				End If
				Solution.LogInfo("Copying data file '§0'", dataFile)
				If Not TranslateHelpers.FileCopy(sourceFile, targetFile) Then
					Solution.LogException(ParserMessageCategory.FileTransferError,
										  "Unable to copy file '§0' to output directory", dataFile)
				End If
			Catch ex As Exception
				Solution.LogException(ParserMessageCategory.FileTransferError,
									  "Unable to copy file '§0' to output directory", dataFile)
			End Try
		Next

		' run post-migration commands
		For Each pragma As VBPragma In Symbol.Pragmas
			If Functions.IsAnyOf(pragma.Name, "postcommand") Then
				Dim cmdText As String = ReplacePragmaPlaceholders(pragma.Arguments(0), True)
				RunExternalCommand(cmdText)
			End If
		Next

		' Tells extenders that the output is complete; this happens after the external commands
		' have finished.
		ExtenderManager.Notify(OperationType.ProjectWritten, Solution, Me, Nothing, Nothing, Nothing, Nothing)
	End Sub

	''' <summary>
	''' The VB layout goes into "My Project", and the C# layout goes into "Properties" through the
	''' CS variant.
	''' </summary>
	Private Sub WriteFilesInProjectFolder(outDir As String)
		If TranslateHelpers.UseCSharp Then
			WriteFilesInProjectFolderCS(outDir)
			Return
		End If

		' project is created, create the My Project folder and add project files
		Dim projDir As String = ParseHelpers.CombinePath(outDir, "My Project")
		Directory.CreateDirectory(projDir)
		Solution.LogInfo("Writing files in §0 directory", projDir)
		Dim fileEncoding As Encoding = Encoding.UTF8
		' The optionally overridden resource encoding applies only to Resources.resx. The other
		' files use File.WriteAllText's default UTF-8 without BOM.
		fileEncoding = DebugHelpers.ResFileEncoding(fileEncoding)

		WriteMyProjectFile(projDir, "AssemblyInfo.vb", AssemblyInfoFileText)
		WriteMyProjectFile(projDir, "Resources.Designer.vb", ResourcesDesignerFileText)
		WriteMyProjectFile(projDir, "Resources.resx", ResourcesResxFileText, fileEncoding)
		WriteMyProjectFile(projDir, "Settings.Designer.vb", SettingsDesignerFileText)
		WriteMyProjectFile(projDir, "Settings.settings", SettingsSettingsFileText)
		WriteMyProjectFile(projDir, "VisualBasic6.Support.vb", VisualBasic6SupportFileText)
		' Keys come from GenerateResourcesResx and already have the form Resources.<culture>.resx,
		' for example "Resources.fr.resx" from "_temp.fr.resx".
		For Each key As String In LocalizedResourceFiles.Keys
			WriteMyProjectFile(projDir, key, LocalizedResourceFiles(key))
		Next
		WriteMyProjectFile(projDir, "Application.Designer.vb", ApplicationDesignerFileText)
		WriteMyProjectFile(projDir, "Application.myapp", ApplicationMyappFileText)

		' copy additional .vb files in project folders
		For Each nameAndKind As KeyValuePair(Of String, ProjectItemKind) In AdditionalSourceFiles
			Dim sourceName As String = nameAndKind.Key
			Dim itemKind As ProjectItemKind = nameAndKind.Value
			Solution.LogInfo("Copying source file '§0'", sourceName)

			Try
				' copy .vb file
				Dim targetFile As String = ParseHelpers.CombinePath(OutputPath, Path.GetFileName(sourceName))
				' If the main file can't be copied, its designer and resx companions are skipped
				' too. Exceptions land in the Catch below, which logs them.
				If TranslateHelpers.FileCopy(sourceName, targetFile) = False Then Continue For
				Select Case itemKind
					' Forms and user controls may have same-named .Designer and .resx siblings
					' next to the source. Each sibling is copied only if it exists.
					Case ProjectItemKind.Form, ProjectItemKind.UserControl
						' copy .Designer.vb file, if any
						Dim designerName As String = Path.ChangeExtension(sourceName, ".Designer.vb")
						If File.Exists(designerName) Then
							targetFile = ParseHelpers.CombinePath(OutputPath, Path.GetFileName(designerName))
							TranslateHelpers.FileCopy(designerName, targetFile)
						End If
						' copy .resx file, if any
						Dim resName As String = Path.ChangeExtension(sourceName, "resx")
						If File.Exists(resName) Then
							targetFile = ParseHelpers.CombinePath(OutputPath, Path.GetFileName(resName))
							TranslateHelpers.FileCopy(resName, targetFile)
						End If
				End Select

			Catch ex As Exception
				Solution.LogException(ParserMessageCategory.FileTransferError,
									  "Unable to copy file '§0' to output directory", sourceName)
			End Try
		Next
	End Sub

	''' <summary>
	''' Called by Write before the output folder is emptied. It does nothing when
	''' ParseHelpers.ParsingStep is below 3 or when no previous project file exists.
	''' </summary>
	Friend Sub ReadOldSettings()
		If ParseHelpers.ParsingStep < 3 Then Return
		If Not File.Exists(OutputProjectFile) Then Return

		' preserve the project guid and source control settings of the existing project
		Guid = ParseHelpers.ReadProjectGuid(OutputProjectFile, Guid)
		Dim projText As String = ParseHelpers.ReadTextFile(OutputProjectFile, False)
		' Captures one contiguous block of whole lines, each holding a single Scc* element whose
		' closing tag matches its opening tag through \k<tag>. Example: "
		' <SccProjectName>x</SccProjectName>\r\n" followed by "
		' <SccLocalPath>y</SccLocalPath>\r\n". Lines must end in CRLF to be included, and the
		' block is pasted verbatim into the %SccSettings% placeholder.
		Dim m As Match = Regex.Match(projText, "([ \t]*<(?<tag>Scc.+?)>.+?</\k<tag>>[ \t]*\r\n)+", RegexOptions.IgnoreCase)
		If m.Success Then SccSettings = m.Value
		' The .vspscc text is read from next to the old output project and written back by Write
		' only when it is non-empty.
		SccFileText = ParseHelpers.ReadTextFile(SccFileName, False)
	End Sub

	Private Function GetStartupObject() As String
		Return GetRenamedProjectItemName(StartupObject)
	End Function

	''' <summary>
	''' Returns the name unchanged when no item matches, so values such as "Sub Main" pass through.
	''' Otherwise it returns the item symbol's .NET name, which may differ after renaming.
	''' </summary>
	Private Function GetRenamedProjectItemName(prjItemName As String) As String
		Dim item As VBProjectItem = GetProjectItemByName(prjItemName)
		If item Is Nothing Then Return prjItemName
		Return item.Symbol.NetName
	End Function

	''' <summary>
	''' Errors are logged and not rethrown, so one unwritable file doesn't stop the rest of the
	''' folder from being written. With no encoding, File.WriteAllText writes UTF-8 without a BOM.
	''' </summary>
	Private Sub WriteMyProjectFile(myProjectDir As String, itemFileName As String, fileText As String, Optional encodingType As Encoding = Nothing)
		Dim fullPath As String = ParseHelpers.CombinePath(myProjectDir, itemFileName)
		Try
			Solution.LogInfo("Writing file §0", fullPath)
			If encodingType Is Nothing Then
				File.WriteAllText(fullPath, fileText)
			Else
				File.WriteAllText(fullPath, fileText, encodingType)
			End If
		Catch ex As Exception
			Solution.LogException(ParserMessageCategory.FileTransferError, "Error writing file §0: §1", fullPath, ex.Message)
		End Try
	End Sub

#End Region

#Region "Private methods involved in code generation"

	''' <summary>
	''' Mirrors WriteFilesInProjectFolder for C#, with .cs file names and the Properties folder.
	''' This variant writes no Application designer or myapp files.
	''' </summary>
	Private Sub WriteFilesInProjectFolderCS(outDir As String)
		' project is created, create the project folder and add project files
		Dim projDir As String = ParseHelpers.CombinePath(outDir, "Properties")
		Directory.CreateDirectory(projDir)
		Solution.LogInfo("Writing files in §0 directory", projDir)
		Dim fileEncoding As Encoding = Encoding.UTF8
		fileEncoding = DebugHelpers.ResFileEncoding(fileEncoding)

		' get names of hard-coded files
		WriteMyProjectFile(projDir, "AssemblyInfo.cs", AssemblyInfoFileText)
		WriteMyProjectFile(projDir, "Resources.Designer.cs", ResourcesDesignerFileText)
		WriteMyProjectFile(projDir, "Resources.resx", ResourcesResxFileText, fileEncoding)
		WriteMyProjectFile(projDir, "Settings.Designer.cs", SettingsDesignerFileText)
		WriteMyProjectFile(projDir, "Settings.settings", SettingsSettingsFileText)
		WriteMyProjectFile(projDir, "VisualBasic6.Support.cs", VisualBasic6SupportFileText)
		' Localized resx texts are shared with the VB path, because both read the same
		' LocalizedResourceFiles dictionary.
		For Each key As String In LocalizedResourceFiles.Keys
			WriteMyProjectFile(projDir, key, LocalizedResourceFiles(key))
		Next

		' copy additional .cs files in project folders
		For Each nameAndKind As KeyValuePair(Of String, ProjectItemKind) In AdditionalSourceFiles
			Dim sourceName As String = nameAndKind.Key
			Dim itemKind As ProjectItemKind = nameAndKind.Value
			Solution.LogInfo("Copying source file '§0'", sourceName)

			Try
				' copy .cs file
				Dim targetFile As String = ParseHelpers.CombinePath(OutputPath, Path.GetFileName(sourceName))
				' A failed copy skips the designer and resx companions of that source file.
				If TranslateHelpers.FileCopy(sourceName, targetFile) = False Then Continue For
				Select Case itemKind
					Case ProjectItemKind.Form, ProjectItemKind.UserControl
						' copy .Designer.cs file, if any
						Dim designerName As String = Path.ChangeExtension(sourceName, ".Designer.cs")
						If File.Exists(designerName) Then
							targetFile = ParseHelpers.CombinePath(OutputPath, Path.GetFileName(designerName))
							TranslateHelpers.FileCopy(designerName, targetFile)
						End If
						' copy .resx file, if any
						Dim resName As String = Path.ChangeExtension(sourceName, "resx")
						If File.Exists(resName) Then
							targetFile = ParseHelpers.CombinePath(OutputPath, Path.GetFileName(resName))
							TranslateHelpers.FileCopy(resName, targetFile)
						End If
				End Select

			Catch ex As Exception
				Solution.LogException(ParserMessageCategory.FileTransferError,
									  "Unable to copy file '§0' to output directory", sourceName)
			End Try
		Next

	End Sub

	Private Function GenerateAssemblyInfo() As String
		If TranslateHelpers.UseCSharp Then Return GenerateAssemblyInfoCS()

		Const templateName As String = "AssemblyInfo.vb"
		Dim content As String = ResourceUtils.GetManifestResourceFile(templateName)

		' Every kind other than a plain Exe (ActiveX DLL, ActiveX EXE, control) is marked
		' ComVisible.
		Dim isLibrary As Boolean = (Me.Kind <> ProjectKind.Exe)
		Dim version As String = OutputCode.FormatString("§0.§1.§2.0", GetProperty("MajorVer", "1"),
																	GetProperty("MinorVer", "0"),
																	GetProperty("RevisionVer", "0"))

		' build the dictionary with content
		Dim dic As New Dictionary(Of String, String)
		dic.Add("ProjectName", NetName)
		dic.Add("Guid", TranslateHelpers.EmbedInQuotes(TypeLibGuid, False))
		dic.Add("Version", TranslateHelpers.EmbedInQuotes(version, False))
		dic.Add("Title", TranslateHelpers.EmbedInQuotes(GetProperty("Title", NetName), False))
		dic.Add("Description", TranslateHelpers.EmbedInQuotes(GetProperty("VersionComments", ""), False))
		dic.Add("Company", TranslateHelpers.EmbedInQuotes(GetProperty("VersionCompanyName", ""), False))
		dic.Add("Product", TranslateHelpers.EmbedInQuotes(GetProperty("VersionProductName", ""), False))
		dic.Add("Copyright", TranslateHelpers.EmbedInQuotes(GetProperty("VersionLegalCopyright", ""), False))
		dic.Add("Trademark", TranslateHelpers.EmbedInQuotes(GetProperty("VersionLegalTrademarks", ""), False))
		' Boolean.ToString yields "True" or "False", which are valid VB literals. The C# variant
		' lowercases them.
		dic.Add("ComVisible", isLibrary.ToString)

		' The COM+ block is appended before placeholder replacement, so its %ProjectName% is
		' filled in along with the template's own placeholders.
		If Me.IsComPlusApplication Then
			' add helper COM+ code
			content &= OutputCode.FormatCode("§n' Attributes to support COM+ applications§n" &
											 "<Assembly: ApplicationName(""%ProjectName%"")>§n§n" &
											 "<Assembly: ApplicationActivation(ActivationOption.Server)>§n")
		End If

		' customize the content
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		' add additional assembly attributes specified in pragmas
		For Each pragma As VBPragma In Symbol.Pragmas
			If pragma.Name <> "addattribute" Then Continue For

			' basic validation
			Dim text As String = pragma.Text
			' Adds missing angle brackets and then a missing "Assembly:" target. Example: "Foo(1)"
			' becomes "<Foo(1)>" and then "<Assembly: Foo(1)>". "<assembly: Foo>" passes
			' unchanged, because the check ignores case.
			If Not text.StartsWith("<") Then text = "<" & text
			If Not text.EndsWith(">") Then text &= ">"
			If Not Regex.IsMatch(text, "^<\s*Assembly:", RegexOptions.IgnoreCase) Then
				text = "<Assembly: " & text.Substring(1)
			End If
			content &= ControlChars.CrLf & text
		Next

		Return TranslateHelpers.PostProcessCode(content, Symbol, True, False)
	End Function

	''' <summary>
	''' Same steps as GenerateAssemblyInfo, with C# attribute syntax, square brackets and lowercase
	''' literals.
	''' </summary>
	Private Function GenerateAssemblyInfoCS() As String
		Const templateName As String = "AssemblyInfo.cs"
		Dim content As String = ResourceUtils.GetManifestResourceFile(templateName)

		Dim isLibrary As Boolean = (Me.Kind <> ProjectKind.Exe)
		Dim version As String = OutputCode.FormatString("§0.§1.§2.0", GetProperty("MajorVer", "1"),
																	GetProperty("MinorVer", "0"),
																	GetProperty("RevisionVer", "0"))

		' build the dictionary with content
		Dim dic As New Dictionary(Of String, String)
		dic.Add("ProjectName", NetName)
		dic.Add("Guid", TranslateHelpers.EmbedInQuotes(TypeLibGuid, False))
		dic.Add("Version", TranslateHelpers.EmbedInQuotes(version, False))
		dic.Add("Title", TranslateHelpers.EmbedInQuotes(GetProperty("Title", NetName), False))
		dic.Add("Description", TranslateHelpers.EmbedInQuotes(GetProperty("VersionComments", ""), False))
		dic.Add("Company", TranslateHelpers.EmbedInQuotes(GetProperty("VersionCompanyName", ""), False))
		dic.Add("Product", TranslateHelpers.EmbedInQuotes(GetProperty("VersionProductName", ""), False))
		dic.Add("Copyright", TranslateHelpers.EmbedInQuotes(GetProperty("VersionLegalCopyright", ""), False))
		dic.Add("Trademark", TranslateHelpers.EmbedInQuotes(GetProperty("VersionLegalTrademarks", ""), False))
		' C# needs lowercase boolean literals, so "True" becomes "true".
		dic.Add("ComVisible", isLibrary.ToString.ToLower)

		If Me.IsComPlusApplication Then
			' add helper COM+ code
			content &= OutputCode.FormatCode("§n// Attributes to support COM+ applications§n" &
											 "[assembly: System.EnterpriseServices.ApplicationName(""%ProjectName%"")]§n§n" &
											 "[assembly: System.EnterpriseServices.ApplicationActivation(System.EnterpriseServices.ActivationOption.Server)]§n")
		End If

		' customize the content
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		' add additional assembly attributes specified in pragmas
		For Each pragma As VBPragma In Symbol.Pragmas
			If pragma.Name <> "addattribute" Then Continue For

			' basic validation
			Dim text As String = pragma.Text
			' Example: "Foo(1)" becomes "[Foo(1)]" and then "[assembly: Foo(1)]". Substring(1)
			' drops the opening bracket before the target is added back.
			If Not text.StartsWith("[") Then text = "[" & text
			If Not text.EndsWith("]") Then text &= "]"
			If Not Regex.IsMatch(text, "^\[\s*Assembly:", RegexOptions.IgnoreCase) Then
				text = "[assembly: " & text.Substring(1)
			End If
			content &= ControlChars.CrLf & text
		Next

		' Uses the C# post-processor, where the VB variant uses TranslateHelpers.PostProcessCode.
		Return TranslateHelpersCS.PostProcessCodeCS(content, Symbol, True, False)
	End Function

	Private Function GenerateApplicationDesigner() As String
		Dim content As String = ResourceUtils.GetManifestResourceFile("Application.Designer.vb")
		Dim pragma As VBPragma = Symbol.SearchPragma("enableappframework")
		If pragma IsNot Nothing Then
			Dim dic As New StringDictionary(Of String)
			dic.Add("ProjectName", NetName)
			dic.Add("MainForm", GetRenamedProjectItemName(pragma.Arguments(0)))
			dic.Add("SplashScreen", GetRenamedProjectItemName(pragma.Arguments(1)))
			dic.Add("VisualStyles", pragma.Arguments(2))
			' Only the argument "1" selects AfterAllFormsClose. Any other value, including "0" or
			' "", gives AfterMainFormCloses.
			dic.Add("ShutdownStyle", IIf(pragma.Arguments(3) <> "1", "AfterMainFormCloses", "AfterAllFormsClose"))
			dic.Add("SingleInstance", pragma.Arguments(4))
			' An empty splash argument removes the splash override. The regex expects the
			' template's exact layout: an attribute line ending in " _", the method line, one body
			' line and "End Sub", all with CRLF endings.
			If pragma.Arguments(1).Length = 0 Then
				' remove the splash screen code
				content = Regex.Replace(content, "<Global\..+> _\r\n.+OnCreateSplashScreen.+\r\n.+\r\n\s*End Sub\r\n", "")
			End If
			content = TranslateHelpers.ReplacePlaceholders(content, dic)
		Else
			' drop the My namespace if the application framework isn't enabled
			Dim index As Integer = content.IndexOf("Namespace My")
			content = content.Remove(index)
		End If
		Return content
	End Function

	''' <summary>
	''' Produces the Application.myapp XML. By default the app framework is off and MainForm is the
	''' renamed startup object.
	''' </summary>
	Private Function GenerateApplicationMyapp() As String
		Dim content As String = ResourceUtils.GetManifestResourceFile("Application.myapp.xml")
		Dim dic As New Dictionary(Of String, String)
		dic.Add("MySubMain", "false")
		dic.Add("MainForm", GetStartupObject())
		dic.Add("SingleInstance", "false")
		dic.Add("ShutdownMode", "0")
		dic.Add("VisualStyles", "false")
		dic.Add("SplashScreen", "")

		Dim pragma As VBPragma = Symbol.SearchPragma("enableappframework")
		If Not RenderAsDll AndAlso pragma IsNot Nothing Then
			dic("MySubMain") = "true"
			dic("MainForm") = pragma.Arguments(0)
			dic("SplashScreen") = pragma.Arguments(1)
			dic("VisualStyles") = pragma.Arguments(2).ToLower
			dic("ShutdownMode") = pragma.Arguments(3)
			dic("SingleInstance") = pragma.Arguments(4).ToLower
		End If

		content = TranslateHelpers.ReplacePlaceholders(content, dic)
		' An empty splash value leaves "<SplashScreen></SplashScreen>", which is removed together
		' with the whitespace before it.
		content = Regex.Replace(content, "\s*<SplashScreen></SplashScreen>", "")
		Return content
	End Function

	''' <summary>
	''' Returns the resx text: the embedded empty template when the project has no .res file, the
	''' cached ResourceFileText when one exists, and otherwise the result of converting the .res
	''' through the ResToResx tool. Caching means repeated calls run the tool only once.
	''' </summary>
	Private Function GenerateResourcesResx() As String
		If String.IsNullOrEmpty(ResourceFileName) Then
			Return ResourceUtils.GetManifestResourceFile("Resources.resx.xml")
		End If
		If ResourceFileText IsNot Nothing Then Return ResourceFileText

		' An empty path means the tool wasn't found. Every failure here returns "" after logging,
		' and the caller stores that "" as the resx text.
		Dim toolPath As String = TranslateHelpers.FindResToResxPath()
		If toolPath.Length = 0 Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Unable to find the ResToResx.exe tool")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		End If

		Solution.LogInfo("Converting resource file §0", ResourceFileName)
		' Removes leftover temporary resx files from earlier runs, so the directory scan below
		' only sees this run's output.
		TranslateHelpers.FilesDelete(TempResxPattern)

		' run the ResToResx.exe tool
		Dim cmdLine As String = OutputCode.FormatString("§0 §1",
													  TranslateHelpers.EmbedInQuotes(ResourceFileName, False),
													  TranslateHelpers.EmbedInQuotes(TempResxFile, False))
		Dim output As String = Nothing
		' An Int32.MinValue result is treated as the tool failing to start, and any other nonzero
		' result as a conversion error.
		Dim nResult As Integer = ParseHelpers.RunExecutable(toolPath, cmdLine, output)
		If nResult = Int32.MinValue Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Unable to run the ResToResx.exe tool")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		ElseIf nResult <> 0 Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Error while converting resource file §0", ResourceFileName)
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		End If

		' read the main .resx file and the localized ones
		For Each resxFile As String In Directory.GetFiles(Directory.GetCurrentDirectory(), TempResxPattern)
			Dim resxText As String = ParseHelpers.ReadTextFile(resxFile, False)
			' Only the text inside name="…" of each data element is rewritten, because of the
			' lookbehind and lookahead. Example: <data name="ICON 101" becomes <data
			' name="ICON_101".
			resxText = Regex.Replace(resxText, "(?<=<data name="").+?(?=""\s+)", AddressOf ResourceName_Replace)
			Dim shortName As String = Path.GetFileName(resxFile)
			' The exact TempResxFile name is the neutral resource. Every other match is a culture
			' variant.
			If shortName = TempResxFile Then
				ResourceFileText = resxText
			Else
				' Example: "_temp.fr.resx" becomes "Resources.fr.resx", the name under which it is
				' written into My Project or Properties.
				Dim localizedName As String = shortName.Replace("_temp", "Resources")
				LocalizedResourceFiles.Add(localizedName, resxText)
			End If
		Next
		' Nothing is deleted here, so _temp.resx stays for the designer generators. If no file
		' named exactly _temp.resx was found, ResourceFileText keeps its earlier value.
		Return ResourceFileText
	End Function

	''' <summary>
	''' Used as the MatchEvaluator both for resx data names and for the GetObject calls in the
	''' generated designer, so both sides sanitize names the same way and still match. Example:
	''' "#101" becomes "_101".
	''' </summary>
	Private Function ResourceName_Replace(ma As Match) As String
		' replace any non-alphanumeric character (except for . and _) with _
		Return Regex.Replace(ma.Value, "[^A-Za-z0-9_.]", "_")
	End Function

	''' <summary>
	''' Without a .res file, the embedded designer template is returned. Otherwise ResGen creates a
	''' strongly typed VB class from _temp.resx, and the class is rewritten as a module.
	''' </summary>
	Private Function GenerateResourcesDesigner() As String
		If TranslateHelpers.UseCSharp Then Return GenerateResourcesDesignerCS()

		' special handling if there isn't a resource file
		If String.IsNullOrEmpty(ResourceFileName) Then
			Return ResourceUtils.GetManifestResourceFile("Resources.Designer.vb")
		End If

		' Called for its side effect only: it ensures _temp.resx is present and sets
		' ResourceFileText. On a cached call it returns early and relies on the temporary file
		' left by the first call.
		GenerateResourcesResx()

		Solution.LogInfo("Generating the Resource.Designer.vb file")
		Const resxFile As String = "My.Resources.Resources.resources"
		Const vbFile As String = "My.Resources.Resources.vb"
		' Stale outputs from a previous run are removed first, so the file read below comes from
		' this ResGen call.
		TranslateHelpers.FileDelete(resxFile)
		TranslateHelpers.FileDelete(vbFile)

		' run the ResGen.exe tool
		Dim cmdLine As String = OutputCode.FormatString("/str:vb,My.Resources,Resources §0 §1",
													  TranslateHelpers.EmbedInQuotes(TempResxFile, False),
													  TranslateHelpers.EmbedInQuotes(resxFile, False))
		' ResGen is looked up among the framework utilities, and an empty path means it wasn't
		' found.
		Dim toolPath As String = TranslateHelpers.FindFrameworkUtility("ResGen.exe", False)
		If toolPath.Length = 0 Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Unable to find the ResGen.exe tool")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		End If

		Dim output As String = Nothing
		Dim nResult As Integer = ParseHelpers.RunExecutable(toolPath, cmdLine, output)
		' The temporary resx files are deleted right after ResGen, whether it succeeded or not, so
		' later calls can't reuse them.
		TranslateHelpers.FilesDelete(TempResxPattern)
		If nResult = Int32.MinValue Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Unable to run the ResGen.exe tool")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		ElseIf nResult <> 0 Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Error while generating Resources.Designer.vb file")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		End If

		' read the Resource.designer.vb file just created
		Dim content As String = ParseHelpers.ReadTextFile(vbFile, False)

		' delete all temporary files
		TranslateHelpers.FileDelete(resxFile)
		' Both ResGen outputs are relative names in the current directory, and only the text of
		' the class file is kept.
		TranslateHelpers.FileDelete(vbFile)

		' change class into module and eliminate suppression attributes toward the end of file
		content = Regex.Replace(content, "(?<=Friend |End )Class\b", "Module")
		' Shared is dropped after Private or Friend because module members can't be declared
		' Shared. Example: "Private Shared resourceMan" becomes "Private resourceMan".
		content = Regex.Replace(content, "(?<=Private |Friend )Shared\b ", "")
		' Removes the SuppressMessage attribute line, the next three lines and the lines up to the
		' next "End Sub". This depends on ResGen's exact output layout with CRLF endings.
		Const pattern As String = "<Global\.System\.Diagnostics\.CodeAnalysis\.SuppressMessageAttribute.+\r\n.+\r\n.+\r\n.+?End Sub\r\n"
		content = Regex.Replace(content, pattern, "")

		' replace "My.Resources" with actual project name
		content = Regex.Replace(content, "(?<=New Global.System.Resources.ResourceManager\("")My\.Resources", NetName)
		' replace any non-alphanumeric character (except for . and _) with _
		content = Regex.Replace(content, "(?<=ResourceManager.GetObject\("").+?(?=""\s*,)", AddressOf ResourceName_Replace)

		' Return the .designer file
		Return content
	End Function

	''' <summary>
	''' The C# variant. With no .res file, only %ProjectName% is filled in the template. Otherwise
	''' ResGen puts the class in the &lt;NetName&gt;.Properties namespace: for NetName "Payroll", §2
	''' yields "/str:cs,Payroll.Properties,Resources".
	''' </summary>
	Private Function GenerateResourcesDesignerCS() As String
		' special handling if there isn't a resource file
		If String.IsNullOrEmpty(ResourceFileName) Then
			Dim template As String = ResourceUtils.GetManifestResourceFile("Resources.Designer.cs")
			Dim dic As New Dictionary(Of String, String)
			dic.Add("ProjectName", NetName)
			Return TranslateHelpers.ReplacePlaceholders(template, dic)
		End If

		GenerateResourcesResx()

		Solution.LogInfo("Generating the Resource.Designer.cs file")
		Const resxFile As String = "My.Resources.Resources.resources"
		Const csFile As String = "My.Resources.Resources.cs"
		TranslateHelpers.FileDelete(resxFile)
		TranslateHelpers.FileDelete(csFile)

		' run the ResGen.exe tool
		Dim cmdLine As String = OutputCode.FormatString("/str:cs,§2.Properties,Resources §0 §1",
													  TranslateHelpers.EmbedInQuotes(TempResxFile, False),
													  TranslateHelpers.EmbedInQuotes(resxFile, False), NetName)
		' Same lookup and the same error handling as the VB variant.
		Dim toolPath As String = TranslateHelpers.FindFrameworkUtility("ResGen.exe", False)
		If toolPath.Length = 0 Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Unable to find the ResGen.exe tool")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		End If

		Dim output As String = Nothing
		Dim nResult As Integer = ParseHelpers.RunExecutable(toolPath, cmdLine, output)
		' The temporary resx files are deleted right after ResGen in this path too.
		TranslateHelpers.FilesDelete(TempResxPattern)
		If nResult = Int32.MinValue Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Unable to run the ResGen.exe tool")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		ElseIf nResult <> 0 Then
			Solution.LogException(ParserMessageCategory.ResourceError, "Error while generating Resources.Designer.cs file")
			If VB6SpecialMethods.ConditionalBreak(0) Then Debugger.Break()
			Return ""
		End If

		' read the Resource.designer.cs file just created
		Dim content As String = ParseHelpers.ReadTextFile(csFile, False)

		' delete all temporary files
		TranslateHelpers.FileDelete(resxFile)
		' Both temporary outputs are removed once the class text has been read.
		TranslateHelpers.FileDelete(csFile)

		' change class into module and eliminate suppression attributes toward the end of file
		content = Regex.Replace(content, "(?<=Friend |End )Class\b", "Module")
		content = Regex.Replace(content, "(?<=Private |Friend )Shared\b ", "")
		Const pattern As String = "<Global\.System\.Diagnostics\.CodeAnalysis\.SuppressMessageAttribute.+\r\n.+\r\n.+\r\n.+?End Sub\r\n"
		content = Regex.Replace(content, pattern, "")

		' replace "My.Resources" with actual project name
		content = Regex.Replace(content, "(?<=New Global.System.Resources.ResourceManager\("")My\.Resources", NetName)
		' replace any non-alphanumeric character (except for . and _) with _
		content = Regex.Replace(content, "(?<=ResourceManager.GetObject\("").+?(?=""\s*,)", AddressOf ResourceName_Replace)

		' Return the .designer file
		Return content

	End Function

	''' <summary>
	''' Only %ProjectName% is filled, then the code is post-processed for the target language.
	''' </summary>
	Private Function GenerateSettingsDesigner() As String
		If TranslateHelpers.UseCSharp Then Return GenerateSettingsDesignerCS()

		Dim dic As New Dictionary(Of String, String)
		dic.Add("ProjectName", NetName)
		Dim content As String = ResourceUtils.GetManifestResourceFile("Settings.Designer.vb")
		' replace the NetName constant
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		' postprocess the resulting code
		Return TranslateHelpers.PostProcessCode(content, Symbol, True, False)
	End Function

	''' <summary>
	''' The C# twin, which differs only in its template and post-processor.
	''' </summary>
	Private Function GenerateSettingsDesignerCS() As String
		Dim dic As New Dictionary(Of String, String)
		dic.Add("ProjectName", NetName)
		Dim content As String = ResourceUtils.GetManifestResourceFile("Settings.Designer.cs")
		' replace the NetName constant
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		' postprocess the resulting code
		Return TranslateHelpersCS.PostProcessCodeCS(content, Symbol, True, False)
	End Function

	''' <summary>
	''' Both languages share this generator; the XML template gets no dictionary substitution and
	''' only goes through PostProcessCode.
	''' </summary>
	Private Function GenerateSettingsSettings() As String
		Dim content As String = ResourceUtils.GetManifestResourceFile("Settings.settings.xml")
		Return TranslateHelpers.PostProcessCode(content, Symbol, True, False)
	End Function

	''' <summary>
	''' Builds the .vbproj. It fills scalar placeholders, then replaces each "****" marker element
	''' with generated XML for items, references, imports, project or COM references and data files.
	''' It is called from Convert and up to twice more from Write, so it must give the same result
	''' on every call.
	''' </summary>
	Friend Function GenerateProjectFile() As String
		If TranslateHelpers.UseCSharp Then Return GenerateProjectFileCS()

		' The shared simple-name list used by AppendAssemblyReference is reset. Without the reset,
		' a second call would treat every assembly as a duplicate and emit no references.
		assemblyNames = New List(Of String)
		Dim appFrameworkPragma As VBPragma = Symbol.SearchPragma("enableappframework")
		' Runs only on the first call. It can add entries to ReferencedAssemblies and
		' ProjectReferences before the loops below read them.
		EnsureIndirectAssemblyReferences()

		' the name of the template depends on the target Visual Studio version
		Dim templateName As String = TranslateHelpers.TranslateTemplateName("Project{0}.vbproj")
		Dim content As String = ResourceUtils.GetManifestResourceFile(templateName)

		' determine the target .NET platform
		Dim targetFramework As String = TranslateHelpers.GetFrameworkVersionFromString(TranslateHelpers.VSTarget)

		' build the dictionary with content
		Dim dic As New Dictionary(Of String, String)
		dic.Add("ProjectName", NetName)
		dic.Add("ProjectGuid", Guid)
		dic.Add("TargetFramework", targetFramework)
		dic.Add("MyType", "WindowsForms")
		dic.Add("OutputType", "WinExe")
		' The default is "<NetName>.<renamed startup>", for example "Payroll.frmMain". The branch
		' below may overwrite it.
		dic.Add("StartUpObject", NetName & "." & GetStartupObject())
		dic.Add("SccSettings", SccSettings)
		dic.Add("ComInterop", IIf(MustPreserveCompatibility, "True", "False"))

		Dim signAssembly As String = ""
		Dim includeAssemblyKeyFile As String = ""
		Dim delaySign As Boolean = False
		' Key file elements are emitted only for a valid absolute key path. They use only the file
		' name, because Write copies the key file to the output root.
		Dim keyFile As String = Me.GetAssemblyKeyFile(delaySign, True)
		If keyFile.Length > 0 Then
			signAssembly = OutputCode.FormatCode("      <SignAssembly>true</SignAssembly>§n" & _
			  "      <AssemblyOriginatorKeyFile>§0</AssemblyOriginatorKeyFile>", Path.GetFileName(keyFile))
			If delaySign Then
				' also add the <DelaySign> element
				signAssembly &= OutputCode.FormatCode("§n   <DelaySign>true</DelaySign>§n")
			End If
			includeAssemblyKeyFile = OutputCode.FormatCode("      <None Include=""§0"" />", Path.GetFileName(keyFile))
		End If
		dic.Add("SignAssembly", signAssembly)
		dic.Add("IncludeAssemblyKeyFile", includeAssemblyKeyFile)

		' VB6 separates constants with ":" and MSBuild with ",". Example: "DEBUG=1:TRACE=0"
		' becomes "DEBUG=1,TRACE=0, WIN32=True", and an empty value gives just "WIN32=True".
		Dim conditionalConstants As String = GetProperty("CondComp", "").Replace(":", ",")
		conditionalConstants &= IIf(conditionalConstants.Length > 1, ", ", "") & "WIN32=True"
		dic.Add("DefineConstants", conditionalConstants)

		' complete project properties with startup object
		If RenderAsDll Then
			dic("OutputType") = "Library"
			dic("StartUpObject") = ""
		ElseIf appFrameworkPragma IsNot Nothing Then
			dic("StartUpObject") = NetName & ".My.MyApplication"
		ElseIf UsesSubMain Then
			dic("StartUpObject") = "Sub Main"
			dic("MyType") = "WindowsFormsWithCustomSubMain"
		End If

		' GenerateAppConfigFile gives the same answer here and in Write, so the project entry and
		' the written file agree.
		If GenerateAppConfigFile() = "" Then
			' remove the app.config element from project file
			content = Regex.Replace(content, "<None Include=""app.config"" />\s+", "")
		End If

		' customize the content
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		' create project items (forms, classes, etc.)
		Dim sbItems As New StringBuilder
		Dim sbResources As New StringBuilder
		CreateProjectItems(sbItems, sbResources)
		' The marker elements are replaced with plain string replacement after placeholder
		' substitution, so the template must contain these exact texts.
		content = content.Replace("<Compile Include=""****""/>", sbItems.ToString)
		content = content.Replace("<EmbeddedResource Include=""****""/>", sbResources.ToString)

		' insert references and imports
		Dim sb As New StringBuilder
		Dim sbImports As New StringBuilder
		Dim importsList As New List(Of String)
		Dim referencesList As New List(Of String)
		For Each asm As Assembly In ReferencedAssemblies
			' determine if we need to mark the assembly as explicitly added
			Dim isExplicitlyAdded As Boolean = ExplicitlyReferencedAssemblies.Contains(asm)
			' add to the list
			AppendAssemblyReference(sb, asm, referencesList, isExplicitlyAdded)
			' import the root namespace of support libraries
			Dim attr As VB6SupportLibraryAttribute = GetCustomAttribute(Of VB6SupportLibraryAttribute)(asm)
			' Each support library's root namespace becomes a project-level import once, and
			' importsList is what prevents repeats.
			If attr IsNot Nothing AndAlso Not String.IsNullOrEmpty(attr.RootNamespace) AndAlso Not importsList.Contains(attr.RootNamespace) Then
				importsList.Add(attr.RootNamespace)
				OutputCode.AppendCode(sbImports, "§t<Import Include=""§0""/>§n", attr.RootNamespace)
			End If
		Next
		' add references needed because of the kind of output being generated
		If IsComPlusApplication Then
			OutputCode.AppendCode(sb, "§t<Reference Include=""System.EnterpriseServices""/>§n")
			OutputCode.AppendCode(sbImports, "§t<Import Include=""System.EnterpriseServices""/>§n")
		End If
		' add project-level imports defined by pragmas
		For Each nsAndFlag As KeyValuePair(Of String, Boolean) In ImportedNamespaces
			Dim nsName As String = nsAndFlag.Key
			If Not importsList.Contains(nsName) AndAlso Not nsAndFlag.Value Then
				importsList.Add(nsName)
				OutputCode.AppendCode(sbImports, "§t<Import Include=""§0""/>§n", nsName)
			End If
		Next
		content = content.Replace("<Reference Include=""****""/>", sb.ToString)
		content = content.Replace("<Import Include=""****""/>", sbImports.ToString)

		' insert project references and proxy references
		Dim projRefBuilder As New StringBuilder
		Dim comRefBuilder As New StringBuilder
		' Each reference becomes one of four things: a ProjectReference to another migrated
		' project, nothing when a .NET equivalent exists, a direct assembly reference for an
		' imported type library, or a COMReference for anything else.
		For Each projRef As VBProjectReference In Me.ProjectReferences
			' A reference with a PIA display name is wrapped as "primary", otherwise as "tlbimp".
			' The value is used only in the COMReference branch.
			Dim primaryOrTlbimp As String = IIf(projRef.PIADisplayName.Length > 0, "primary", "tlbimp")
			If projRef.ReferencedProject IsNot Nothing Then
				' referencing another project
				Dim referenceFile As String = TranslateHelpers.GetRelativePath(projRef.ReferencedProject.OutputProjectFile, OutputPath)
				' The path is relative from this project's output folder to the other project's
				' output file, and its Guid goes in braces.
				OutputCode.AppendCode(projRefBuilder, "§t<ProjectReference Include=""§0"">§n" &
					 "§t§t<Project>{§1}</Project>§n" &
					 "§t§t<Name>§2</Name>§n" &
					 "§t</ProjectReference>§n", referenceFile, projRef.ReferencedProject.Guid, projRef.ReferencedProject.NetName)

			ElseIf projRef.HasNetEquivalent Then
				Continue For

			ElseIf TranslateHelpers.ReferencedCOMTypeLibs.ContainsKey(projRef.Name) Then
				' A type library listed in ReferencedCOMTypeLibs may still be missing from the
				' index. In that case the reference's own interop assembly is used, if it has one.
				Dim typeLibInfo As TypeLibInfo = TypeLibIndex.SearchByName(projRef.Name, Nothing)
				If typeLibInfo Is Nothing Then
					' this only happens on VB6SPECIAL type libraries
					If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
					If projRef.InteropAssembly IsNot Nothing Then
						AppendAssemblyReference(projRefBuilder, projRef.InteropAssembly, referencesList)
					End If

				ElseIf typeLibInfo.IsPIA Then
					' A PIA is loaded by the assembly name recorded for the library and referenced
					' like any other assembly.
					Dim asmName As AssemblyName = TranslateHelpers.ReferencedCOMTypeLibs(projRef.Name)
					Dim asm As Assembly = AssemblyLoader.Load(asmName, False)
					AppendAssemblyReference(projRefBuilder, asm, referencesList)

				Else
					' we must add a tlbimp proxy assembly
					For Each fName As String In Directory.GetFiles(typeLibInfo.GetFolderName)
						' Every file in the type library's folder is loaded and offered as a
						' reference. AppendAssemblyReference ignores Nothing and repeated paths.
						Dim asm As Assembly = AssemblyLoader.LoadFile(fName, False, False)
						AppendAssemblyReference(projRefBuilder, asm, referencesList)
					Next
				End If

			Else
				' this is an ActiveX control or other referenced type library
				OutputCode.AppendCode(comRefBuilder, "§t<COMReference Include=""§0"">§n" &
							  "§t§t<Guid>{§1}</Guid>§n" &
							  "§t§t<VersionMajor>§2</VersionMajor>§n" &
							  "§t§t<VersionMinor>§3</VersionMinor>§n" &
							  "§t§t<Lcid>§4</Lcid>§n" &
							  "§t<WrapperTool>§5</WrapperTool>§n" &
							  "§t<Isolated>False</Isolated>§n" &
							  "§t</COMReference>§n",
									projRef.Name, projRef.Guid.ToString,
									projRef.MaxVersion, projRef.MinVersion,
									projRef.Lcid, primaryOrTlbimp)
			End If
		Next
		' Project references and assembly proxies share one builder, and COM wrappers use another.
		content = content.Replace("<ProjectReference Include=""****""/>", projRefBuilder.ToString)
		content = content.Replace("<COMReference Include=""****""/>", comRefBuilder.ToString)

		' insert additional data files (if any)
		Dim sbData As New StringBuilder
		' Data files become Content items with PreserveNewest, using the same relative paths under
		' which Write copies them.
		For Each dataFile As String In DataFiles
			OutputCode.AppendCode(sbData, "§t§t<Content Include=""§0"">§n" &
				"§t§t§t<CopyToOutputDirectory>PreserveNewest</CopyToOutputDirectory>§n" &
				"§t§t</Content>§n", dataFile)
		Next
		' The ItemGroup wrapper is added only when there is data, so with no data files the marker
		' is replaced by an empty string.
		If sbData.Length > 0 Then
			' if there is a data file, add the full <ItemGroup> markup
			sbData.Insert(0, vbTab & "<ItemGroup>")
			sbData.Append(vbTab & "</ItemGroup>")
		End If
		content = content.Replace("<ItemGroup ****/>", sbData.ToString)

		' postprocess the resulting code
		Return TranslateHelpers.PostProcessCode(content, Symbol, True, False)
	End Function

	''' <summary>
	''' The C# counterpart of GenerateProjectFile. It differs in template choice, in emitting
	''' StartupObject as a whole PropertyGroup from SubMainModule, in having no project-level
	''' imports, and in using a bare WIN32 constant.
	''' </summary>
	Private Function GenerateProjectFileCS() As String

		assemblyNames = New List(Of String)
		EnsureIndirectAssemblyReferences()

		' the name of the template depends on the target Visual Studio version
		Dim templateName As String = "Project2010.csproj"
		' Example: a VSTarget containing "2013" turns "Project2010.csproj" into
		' "Project2013.csproj", and other targets keep the 2010 template.
		If TranslateHelpers.VSTarget.Contains("2012") Then
			templateName = templateName.Replace("2010", "2012")
		End If
		If TranslateHelpers.VSTarget.Contains("2013") Then
			templateName = templateName.Replace("2010", "2013")
		End If
		Dim content As String = ResourceUtils.GetManifestResourceFile(templateName)

		' determine the target .NET platform
		Dim targetFramework As String = TranslateHelpers.GetFrameworkVersionFromString(TranslateHelpers.VSTarget)

		' build the dictionary with content
		Dim dic As New Dictionary(Of String, String)
		dic.Add("ProjectName", NetName)
		dic.Add("ProjectGuid", Guid)
		dic.Add("OutputType", "WinExe")
		dic.Add("TargetFramework", targetFramework)
		dic.Add("SccSettings", SccSettings)
		dic.Add("ComInterop", IIf(MustPreserveCompatibility, "True", "False"))

		Dim signAssembly As String = ""
		Dim includeAssemblyKeyFile As String = ""
		Dim delaySign As Boolean = False
		Dim keyFile As String = Me.GetAssemblyKeyFile(delaySign, True)
		If keyFile.Length > 0 Then
			signAssembly = OutputCode.FormatCode("      <SignAssembly>true</SignAssembly>§n" & _
			  "      <AssemblyOriginatorKeyFile>§0</AssemblyOriginatorKeyFile>", Path.GetFileName(keyFile))
			If delaySign Then
				' also add the <DelaySign> element
				signAssembly &= OutputCode.FormatCode("§n   <DelaySign>true</DelaySign>§n")
			End If
			includeAssemblyKeyFile = OutputCode.FormatCode("      <None Include=""§0"" />", Path.GetFileName(keyFile))
		End If
		dic.Add("SignAssembly", signAssembly)
		dic.Add("IncludeAssemblyKeyFile", includeAssemblyKeyFile)

		Dim conditionalConstants As String = GetProperty("CondComp", "").Replace(":", ",")
		' C# defines symbols without values. Example: an empty CondComp gives "WIN32", and "A=1"
		' gives "A=1, WIN32".
		conditionalConstants &= IIf(conditionalConstants.Length > 1, ", ", "") & "WIN32"
		dic.Add("DefineConstants", conditionalConstants)

		' complete project properties with startup object
		Dim startupObjectXml As String = ""
		' Libraries get no startup element. Executables point to the Sub Main module, for example
		' "Payroll.Module1".
		If RenderAsDll Then
			dic("OutputType") = "Library"
		Else
			startupObjectXml = OutputCode.FormatCode("§t<PropertyGroup>§n" &
				 "§t§t<StartupObject>§0.§1</StartupObject>§n" &
				 "§t</PropertyGroup>", NetName, SubMainModule)
		End If
		dic.Add("StartupObject", startupObjectXml)

		If GenerateAppConfigFile() = "" Then
			' remove the app.config element from project file
			content = Regex.Replace(content, "<None Include=""app.config"" />\s+", "")
		End If

		' customize the content
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		' create project items (forms, classes, etc.)
		Dim sbItems As New StringBuilder
		Dim sbResources As New StringBuilder
		CreateProjectItems(sbItems, sbResources)
		content = content.Replace("<Compile Include=""****""/>", sbItems.ToString)
		content = content.Replace("<EmbeddedResource Include=""****""/>", sbResources.ToString)

		' insert references
		Dim sb As New StringBuilder
		Dim referencesList As New List(Of String)
		' Same reference rules as the VB path, but no import list is collected.
		For Each asm As Assembly In ReferencedAssemblies
			' determine if we need to mark the assembly as explicitly added
			Dim isExplicitlyAdded As Boolean = ExplicitlyReferencedAssemblies.Contains(asm)
			' add to the list
			AppendAssemblyReference(sb, asm, referencesList, isExplicitlyAdded)
		Next
		' add references needed because of the kind of output being generated
		If IsComPlusApplication Then
			OutputCode.AppendCode(sb, "§t<Reference Include=""System.EnterpriseServices""/>§n")
		End If
		content = content.Replace("<Reference Include=""****""/>", sb.ToString)

		' insert project references and proxy references
		Dim projRefBuilder As New StringBuilder
		Dim comRefBuilder As New StringBuilder
		' Same four-way split of project references as the VB generator.
		For Each projRef As VBProjectReference In Me.ProjectReferences
			Dim primaryOrTlbimp As String = IIf(projRef.PIADisplayName.Length > 0, "primary", "tlbimp")
			If projRef.ReferencedProject IsNot Nothing Then
				' referencing another project
				Dim referenceFile As String = TranslateHelpers.GetRelativePath(projRef.ReferencedProject.OutputProjectFile, OutputPath)
				OutputCode.AppendCode(projRefBuilder, "§t<ProjectReference Include=""§0"">§n" &
					 "§t§t<Project>{§1}</Project>§n" &
					 "§t§t<Name>§2</Name>§n" &
					 "§t</ProjectReference>§n", referenceFile, projRef.ReferencedProject.Guid, projRef.ReferencedProject.NetName)

			ElseIf projRef.HasNetEquivalent Then
				Continue For

			ElseIf TranslateHelpers.ReferencedCOMTypeLibs.ContainsKey(projRef.Name) Then
				Dim typeLibInfo As TypeLibInfo = TypeLibIndex.SearchByName(projRef.Name, Nothing)
				If typeLibInfo Is Nothing Then
					' this only happens on VB6SPECIAL type libraries
					If VB6SpecialMethods.ConditionalBreak(1) Then Debugger.Break()
					If projRef.InteropAssembly IsNot Nothing Then
						AppendAssemblyReference(projRefBuilder, projRef.InteropAssembly, referencesList)
					End If

				ElseIf typeLibInfo.IsPIA Then
					Dim asmName As AssemblyName = TranslateHelpers.ReferencedCOMTypeLibs(projRef.Name)
					Dim asm As Assembly = AssemblyLoader.Load(asmName, False)
					AppendAssemblyReference(projRefBuilder, asm, referencesList)

				Else
					' we must add a tlbimp proxy assembly
					For Each fName As String In Directory.GetFiles(typeLibInfo.GetFolderName)
						Dim asm As Assembly = AssemblyLoader.LoadFile(fName, False, False)
						AppendAssemblyReference(projRefBuilder, asm, referencesList)
					Next
				End If

			Else
				' this is an ActiveX control or other referenced type library
				OutputCode.AppendCode(comRefBuilder, "§t<COMReference Include=""§0"">§n" &
							  "§t§t<Guid>{§1}</Guid>§n" &
							  "§t§t<VersionMajor>§2</VersionMajor>§n" &
							  "§t§t<VersionMinor>§3</VersionMinor>§n" &
							  "§t§t<Lcid>§4</Lcid>§n" &
							  "§t<WrapperTool>§5</WrapperTool>§n" &
							  "§t<Isolated>False</Isolated>§n" &
							  "§t</COMReference>§n",
									projRef.Name, projRef.Guid.ToString,
									projRef.MaxVersion, projRef.MinVersion,
									projRef.Lcid, primaryOrTlbimp)
			End If
		Next
		content = content.Replace("<ProjectReference Include=""****""/>", projRefBuilder.ToString)
		content = content.Replace("<COMReference Include=""****""/>", comRefBuilder.ToString)

		' insert additional data files (if any)
		Dim sbData As New StringBuilder
		For Each dataFile As String In DataFiles
			OutputCode.AppendCode(sbData, "§t§t<Content Include=""§0"">§n" &
				"§t§t§t<CopyToOutputDirectory>PreserveNewest</CopyToOutputDirectory>§n" &
				"§t§t</Content>§n", dataFile)
		Next
		If sbData.Length > 0 Then
			' if there is a data file, add the full <ItemGroup> markup
			sbData.Insert(0, vbTab & "<ItemGroup>")
			sbData.Append(vbTab & "</ItemGroup>")
		End If
		content = content.Replace("<ItemGroup ****/>", sbData.ToString)

		' postprocess the resulting code
		Return TranslateHelpersCS.PostProcessCodeCS(content, Symbol, True, False)
	End Function

	''' <summary>
	''' Writes the item XML for both languages from three sources: the migrated items, the
	''' AddSourceFile files that Write copies, and linked files that stay in place.
	''' </summary>
	Private Sub CreateProjectItems(sbItems As StringBuilder, sbResources As StringBuilder)
		For Each item As VBProjectItem In ProjectItems
			' Excluded items are skipped, so no Compile element points to a file that was not
			' generated.
			If item.MustBeExcluded Then Continue For

			Select Case item.Kind
				' Code-only items need just one Compile element.
				Case ProjectItemKind.Module, ProjectItemKind.Class, ProjectItemKind.DataEnvironment
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" />§n", item.NetFileName)

				' A form has a code file plus a designer nested under it with SubType Form. The
				' resx is embedded only when the item actually has resources.
				Case ProjectItemKind.Form, ProjectItemKind.MDIForm
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" />§n", item.NetFileName)
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§1"">§n" &
						"         <DependentUpon>§0</DependentUpon>§n" &
						"         <SubType>Form</SubType>§n" &
						"      </Compile>§n", item.NetFileName, item.NetDesignerFileName)
					If item.Resources.Count > 0 Then
						OutputCode.AppendCode(sbResources, "      <EmbeddedResource Include=""§1"">§n" &
							"          <SubType>Designer</SubType>§n" &
							"          <DependentUpon>§0</DependentUpon>§n" &
							"    </EmbeddedResource>§n", item.NetFileName, item.NetResourcesFileName)
					End If

				' UserControl, PropertyPage and UserDocument are all marked with the UserControl
				' SubType.
				Case ProjectItemKind.UserControl, ProjectItemKind.PropertyPage, ProjectItemKind.UserDocument
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" >§n" &
						"         <SubType>UserControl</SubType>§n" &
						"      </Compile>§n", item.NetFileName)
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§1"">§n" &
						"         <DependentUpon>§0</DependentUpon>§n" &
						"      </Compile>§n", item.NetFileName, item.NetDesignerFileName)
					If item.Resources.Count > 0 Then
						OutputCode.AppendCode(sbResources, "      <EmbeddedResource Include=""§1"">§n" &
							"          <SubType>Designer</SubType>§n" &
							"          <DependentUpon>§0</DependentUpon>§n" &
							"    </EmbeddedResource>§n", item.NetFileName, item.NetResourcesFileName)
					End If
			End Select
		Next

		' additional source files compiled into the project
		For Each nameAndKind As KeyValuePair(Of String, ProjectItemKind) In AdditionalSourceFiles
			' Only the file name is used, matching the flat copy made by
			' WriteFilesInProjectFolder.
			Dim srcFile As String = Path.GetFileName(nameAndKind.Key)
			Dim itemKind As ProjectItemKind = nameAndKind.Value
			Select Case itemKind
				Case ProjectItemKind.Form, ProjectItemKind.UserControl
					' Example: "Form1.vb" gives "Form1.Designer.vb", or "Form1.Designer.cs" for
					' C#.
					Dim designerFile As String = Path.ChangeExtension(srcFile, IIf(TranslateHelpers.UseCSharp, ".Designer.cs", ".Designer.vb"))
					' The resx is checked for at its full source path, but it is included by file
					' name only, because the copy step flattens it to the output root.
					Dim resxFile As String = Path.ChangeExtension(nameAndKind.Key, ".resx")
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" >§n" &
						"         <SubType>§1</SubType>§n" &
						"      </Compile>§n", srcFile, itemKind.ToString)
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"">§n" &
						"         <DependentUpon>§1</DependentUpon>§n" &
						"         <SubType>§2</SubType>§n" &
						"      </Compile>§n", designerFile, srcFile, itemKind.ToString)
					If File.Exists(resxFile) Then
						OutputCode.AppendCode(sbResources, "      <EmbeddedResource Include=""§0"">§n" &
							"          <SubType>Designer</SubType>§n" &
							"          <DependentUpon>§1</DependentUpon>§n" &
							"    </EmbeddedResource>§n", Path.GetFileName(resxFile), srcFile)
					End If
				' Other kinds are compiled as plain code files.
				Case Else
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" />§n", srcFile)
			End Select
		Next

		' additional source files linked to the project
		For Each nameAndKind As KeyValuePair(Of String, ProjectItemKind) In AdditionalLinkedFiles
			' Linked files stay where they are. Include holds a path relative to OutputPath, and
			' Link holds the bare name, so the file shows at the project root.
			Dim linkName As String = Path.GetFileName(nameAndKind.Key)
			Dim itemKind As ProjectItemKind = nameAndKind.Value
			Dim relPath As String = TranslateHelpers.GetRelativePath(nameAndKind.Key, OutputPath)
			Select Case itemKind
				Case ProjectItemKind.Form, ProjectItemKind.UserControl
					Dim designerFile As String = Path.ChangeExtension(nameAndKind.Key, IIf(TranslateHelpers.UseCSharp, ".Designer.cs", ".Designer.vb"))
					Dim resxFile As String = Path.ChangeExtension(nameAndKind.Key, ".resx")
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" >§n" &
						"         <Link>§1</Link>" &
						"         <SubType>§2</SubType>" &
						"      </Compile>§n", relPath, linkName, itemKind.ToString)
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"">§n" &
						"         <Link>§1</Link>§n" &
						"         <DependentUpon>§2</DependentUpon>§n" &
						"      </Compile>§n", TranslateHelpers.GetRelativePath(designerFile, OutputPath), Path.GetFileName(designerFile), linkName)
					If File.Exists(resxFile) Then
						OutputCode.AppendCode(sbResources, "      <EmbeddedResource Include=""§0"">§n" &
							"         <Link>§1</Link>§n" &
							"          <SubType>Designer</SubType>§n" &
							"          <DependentUpon>§2</DependentUpon>§n" &
							"    </EmbeddedResource>§n", TranslateHelpers.GetRelativePath(resxFile, OutputPath), Path.GetFileName(resxFile), linkName)
					End If
				Case Else
					OutputCode.AppendCode(sbItems, "      <Compile Include=""§0"" >§n" &
						"        <Link>§1</Link>§n" &
						"      </Compile>§n", relPath, linkName)
			End Select
		Next
	End Sub

	''' <summary>
	''' The VB6 Command32 property becomes the debugger's start arguments, XML-encoded so quotes and
	''' ampersands stay valid.
	''' </summary>
	Public Function GenerateProjectUserFile() As String
		Dim startArguments As String = GetProperty("Command32", "")
		Dim content As String = ResourceUtils.GetManifestResourceFile("Project.vbproj.user")
		Dim dic As New Dictionary(Of String, String)
		dic.Add("StartArguments", TranslateHelpers.XmlEncode(startArguments))
		content = TranslateHelpers.ReplacePlaceholders(content, dic)
		Return TranslateHelpers.PostProcessCode(content, Symbol, True, False)
	End Function

	''' <summary>
	''' Returns "" for any target other than v4.0 or v4.5. Callers treat "" as the signal to skip
	''' both the file and its project entry.
	''' </summary>
	Public Function GenerateAppConfigFile() As String
		Dim targetFramework As String = TranslateHelpers.GetFrameworkVersionFromString(TranslateHelpers.VSTarget)
		' an app.config file is needed only for .NET 4.x
		If Not Functions.IsAnyOf(targetFramework, "v4.0", "v4.5") Then Return ""

		Dim content As String = ResourceUtils.GetManifestResourceFile("app.configfile")
		Dim dic As New Dictionary(Of String, String)
		dic.Add("TargetFramework", targetFramework)
		content = TranslateHelpers.ReplacePlaceholders(content, dic)
		Return content
	End Function

	''' <summary>
	''' Appends one Reference element unless the assembly is filtered out or already listed. The
	''' key-file assembly, the engine's own assembly and Nothing are never referenced.
	''' </summary>
	Private Sub AppendAssemblyReference(sb As StringBuilder, asm As Assembly, referenceList As List(Of String), Optional forceAdd As Boolean = False)
		If asm Is Nothing Then Return
		If asm Is GetType(VBSolution).Assembly Then Return

		' Names are compared by uppercase simple name. Example: "System.Data, Version=…" becomes
		' "SYSTEM.DATA".
		Dim asmName As String = asm.FullName.Split(","c)(0).ToUpper
		' A repeated simple name is dropped unless forced. A forced repeat still goes through the
		' path check below.
		If assemblyNames.Contains(asmName) Then
			If Not forceAdd Then Return
		Else
			assemblyNames.Add(asmName)
		End If

		' For non-forced assemblies, a type-library interop assembly may first be swapped for its
		' .NET alias. Framework assemblies, discardable type libraries and outputs of referenced
		' projects are then skipped.
		If Not forceAdd Then
			asm = FindAssemblyNetAlias(asm)
			' framework assemblies are referenced by the template
			If ParseHelpers.IsFrameworkName(asmName, True) Then Return
			' The alias swap above may change the assembly, so the discard check uses the swapped
			' assembly's name, while the framework check used the original name.
			If SpecialRulesManager.IsDiscardableTypeLibrary(asm.GetName().Name, Me) Then Return
			' skip assemblies produced by referenced projects
			For Each projRef As VBProjectReference In ProjectReferences
				' Skipped when a referenced project's name equals the simple name, because that
				' project is already a ProjectReference.
				If projRef.Kind = ProjectReferenceKind.Project AndAlso Functions.EqualStrings(projRef.Project.Name, asmName) Then Return
			Next
		End If

		' A copy found in the known library paths is referenced in place of the loaded one.
		Dim knownAsm As Assembly = TranslateHelpers.FindAssemblyInKnownPaths(asm.GetName().FullName, False)
		If knownAsm IsNot Nothing Then asm = knownAsm

		' An assembly found only in the Primary Interop Assemblies folder under Program Files gets
		' no HintPath.
		Dim isPIA As Boolean = False
		If knownAsm Is Nothing Then
			Dim piaFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Microsoft.NET\Primary Interop Assemblies"
			knownAsm = TranslateHelpers.FindAssembly(asm.GetName().Name, piaFolder, False, True, Nothing)
			If knownAsm IsNot Nothing Then isPIA = True
		End If

		Dim asmLocation As String = AssemblyLoader.GetLocation(asm)
		Dim refPath As String = asmLocation
		' An assembly with no file location can't be referenced, and it is skipped after its name
		' has already been recorded.
		If String.IsNullOrEmpty(asmLocation) Then Return

		' The Private flag (copy local) is True for anything outside the GAC.
		Dim copyLocal As Boolean = Not asm.GlobalAssemblyCache
		Dim inSupportFolder As Boolean = False
		' A non-GAC assembly not found in the known paths is referenced through the solution's
		' support DLL folder. SupportDLLs maps that target path to the real location.
		If Not asm.GlobalAssemblyCache AndAlso knownAsm Is Nothing Then
			refPath = Solution.GetFileNameInSupportDLLFolder(refPath)
			inSupportFolder = True
		End If

		' referenceList is local to one project-file generation and is shared by regular and proxy
		' references, so each path appears only once.
		If referenceList.Contains(refPath) Then Return
		referenceList.Add(refPath)

		If inSupportFolder Then
			' A different DLL with the same target name, judged only by file length, gets a new
			' key. Example: with 3 entries in SupportDLLs and a longer file already under
			' "…\Foo.dll", the key becomes "…\Foo.dll_3". That suffixed name is also what the
			' HintPath shows.
			If Solution.SupportDLLs.ContainsKey(refPath) Then
				' a different DLL with the same name gets a new name
				Dim existingFile As String = Solution.SupportDLLs(refPath)
				Dim existingInfo As New FileInfo(existingFile)
				Dim newInfo As New FileInfo(asmLocation)
				If existingInfo.Length <> newInfo.Length Then
					refPath = refPath & "_" & CStr(Solution.SupportDLLs.Count)
					Solution.SupportDLLs.Add(refPath, asmLocation)
				End If
			Else
				Solution.SupportDLLs.Add(refPath, asmLocation)
			End If
		End If

		' HintPath is written relative to the output folder, which keeps the project movable
		' together with its support folder.
		refPath = TranslateHelpers.GetRelativePath(refPath, OutputPath)
		Dim hintPath As String = OutputCode.FormatCode("§t§t<HintPath>§0</HintPath>§n", refPath)
		' PIAs rely on normal assembly resolution and get no HintPath.
		If isPIA Then hintPath = ""

		OutputCode.AppendCode(sb, "§t<Reference Include=""§0"">§n" &
			"§t§t<Private>§2</Private>§n" &
			"§t§t<SpecificVersion>False</SpecificVersion>§n" &
			"§1§t</Reference>§n", asm.FullName, hintPath, copyLocal)
	End Sub

	''' <summary>
	''' Only type-library interop assemblies are candidates. MSDATASRC, and any library named as a
	''' TypeLibrary by a VB6ObjectAttribute, are kept as they are. Otherwise, for a library named
	''' Foo, any attribute TypeName starting with "foo." points to a .NET type whose assembly
	''' replaces it. A match that lists DependsOnAssemblies keeps the COM assembly instead.
	''' </summary>
	Private Function FindAssemblyNetAlias(comAsm As Assembly) As Assembly
		If GetCustomAttribute(Of ImportedFromTypeLibAttribute)(comAsm) Is Nothing Then Return comAsm

		Dim libName As String = comAsm.GetName().Name
		Dim prefix As String = libName.ToLower() & "."
		Dim aliasAsm As Assembly = Nothing
		' MSDATASRC always stays a COM reference.
		If Functions.IsAnyOf(libName, "MSDATASRC") Then Return comAsm

		For Each kvp As KeyValuePair(Of Type, VB6ObjectAttribute) In Functions.VB6ObjectAttributes
			Dim attr As VB6ObjectAttribute = kvp.Value
			If Functions.EqualStrings(attr.TypeLibrary, libName) Then Return comAsm
			If attr.TypeName.ToLower().StartsWith(prefix) Then
				If attr.DependsOnAssemblies.Length > 0 Then Return comAsm
				aliasAsm = kvp.Key.Assembly
			End If
		Next

		' When several types match, the last one scanned decides the alias.
		If aliasAsm IsNot Nothing Then Return aliasAsm
		Return comAsm
	End Function

	''' <summary>
	''' Runs once per project, because the list acts as a run-once flag. It walks referenced, used
	''' classes in external references so that assemblies or projects exposed by their signatures
	''' are referenced too.
	''' </summary>
	Private Sub EnsureIndirectAssemblyReferences()
		If indirectReferencedAssemblies IsNot Nothing Then Return
		indirectReferencedAssemblies = New List(Of Assembly)

		' Iterates over a snapshot because EnsureProjectIsReferenced can add to ProjectReferences.
		' Changing a list during For Each would throw.
		For Each projRef As VBProjectReference In ProjectReferences.ToArray()
			' The built-in VB libraries and stdole are skipped.
			If Functions.IsAnyOf(projRef.Name, "VB", "VBA", "VBRUN", "stdole") Then Continue For
			' Type-library and other references are inspected only when their file is a DLL.
			If projRef.Kind <> ProjectReferenceKind.VBLibrary AndAlso projRef.Kind <> ProjectReferenceKind.Project Then
				If Not Functions.IsDllFile(projRef.FileName) Then Continue For
			End If

			For Each typeSymb As VBSymbol In projRef.TypeSymbols
				' Enums, non-class types and unused types add no dependencies.
				If typeSymb.Kind = SymbolKind.Enum Then Continue For
				If Not typeSymb.IsClass() Then Continue For
				If Not typeSymb.IsReferenced(False) Then Continue For
				EnsureIndirectAssemblyReferences(projRef, typeSymb)
			Next
		Next
	End Sub

	''' <summary>
	''' A .NET-backed type is handled through reflection, which references the DLLs of its base
	''' type, interfaces and member signatures. A type from another VB6 project is handled by adding
	''' project references for its interfaces and member types.
	''' </summary>
	Private Sub EnsureIndirectAssemblyReferences(prjRef As VBProjectReference, typeSymb As VBSymbol)
		Dim prjItem As VBProjectItem = Nothing
		Dim projSymb As VBSymbol = Nothing
		Dim typ As Type = TryCast(typeSymb.Value, Type)
		Dim isNetType As Boolean = typ IsNot Nothing

		If isNetType Then
			' The type may be mapped to a replacement .NET type first. A BaseType of Nothing, as
			' on interfaces, is ignored by EnsureDllIsReferenced.
			typ = Functions.ConvertTypeNameToNetType(typ.FullName, typ, False)
			EnsureDllIsReferenced(typ.BaseType)
			For Each itf As Type In typ.GetInterfaces()
				EnsureDllIsReferenced(itf)
			Next
		Else
			' A VB6 type needs both a project item and a project symbol. Without them there is
			' nothing to resolve, and the member scan is skipped.
			prjItem = typeSymb.GetProjectItem(False)
			If prjItem Is Nothing Then Return
			projSymb = prjItem.Symbol.GetProjectSymbol()
			If projSymb Is Nothing Then Return
			For Each itfName As String In prjItem.ImplementedInterfaces
				Dim itfSymb As VBSymbol = prjItem.FindSymbol(itfName, Nothing, True, Nothing, "")
				' An interface name that doesn't resolve gives Nothing, which
				' EnsureProjectIsReferenced ignores. Each symbol is checked only once per project.
				EnsureProjectIsReferenced(itfSymb)
			Next
		End If

		' Only public, referenced fields, properties, functions and subs can expose a dependency.
		For Each memberSymb As VBSymbol In typeSymb.Symbols
			If Not memberSymb.IsPublic() Then Continue For
			If memberSymb.Kind <> SymbolKind.ClassVar AndAlso memberSymb.Kind <> SymbolKind.Property AndAlso
				memberSymb.Kind <> SymbolKind.Function AndAlso memberSymb.Kind <> SymbolKind.Sub Then Continue For
			If Not memberSymb.IsReferenced(False) Then Continue For

			If isNetType Then
				' Only public instance members are looked up, and only the first member with the
				' name is inspected, so other overloads are not examined.
				Dim members As MemberInfo() = typ.GetMember(memberSymb.Name, BindingFlags.Instance Or BindingFlags.Public)
				If members IsNot Nothing AndAlso members.Length <> 0 Then
					Dim member As MemberInfo = members(0)
					Dim memberType As Type = Nothing
					Dim params As ParameterInfo() = Nothing
					If TypeOf member Is FieldInfo Then
						Dim fi As FieldInfo = DirectCast(member, FieldInfo)
						memberType = fi.FieldType
					ElseIf TypeOf member Is PropertyInfo Then
						Dim pi As PropertyInfo = DirectCast(member, PropertyInfo)
						memberType = pi.PropertyType
						' The getter's parameters cover indexed properties.
						If pi.GetGetMethod() IsNot Nothing Then params = pi.GetGetMethod().GetParameters()
					ElseIf TypeOf member Is MethodInfo Then
						Dim mi As MethodInfo = DirectCast(member, MethodInfo)
						memberType = mi.ReturnType
						params = mi.GetParameters()
					End If
					If memberType IsNot Nothing Then EnsureDllIsReferenced(memberType)
					If params IsNot Nothing Then
						For Each param As ParameterInfo In params
							EnsureDllIsReferenced(param.ParameterType)
						Next
					End If
				End If
			Else
				' Subs have no result type, and class variables have no parameters. Each remaining
				' type goes through EnsureProjectIsReferenced.
				If memberSymb.Kind <> SymbolKind.Sub Then EnsureProjectIsReferenced(memberSymb.TypeSymbol)
				If memberSymb.Kind <> SymbolKind.ClassVar Then
					For Each paramSymb As VBSymbol In memberSymb.Parameters
						EnsureProjectIsReferenced(paramSymb)
					Next
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Generate the content of the VisualBasic6.Support.vb file
	''' </summary>
	Private Function GenerateVisualBasic6Support() As String
		' Builds the VB support module from project-wide facts: help settings, a unique ID, the
		' printer suffix, Sub Main bootstrapping, global-class instances, DataEnvironment
		' accessors and fixed-length string types.
		If TranslateHelpers.UseCSharp Then Return GenerateVisualBasic6SupportCS()

		' build the dictionary with content
		Dim dic As New Dictionary(Of String, String)
		Dim helpFile As String = Properties.GetValue("HelpFile", "")
		Dim HelpContextID As String = Properties.GetValue("HelpContextID", "0")
		Dim title As String = Properties.GetValue("Title", "")

		dic.Add("HelpFile", TranslateHelpers.EmbedInQuotes(helpFile, False))
		dic.Add("HelpContextID", HelpContextID)
		' The title is lowercased before it is quoted into the template.
		dic.Add("Title", TranslateHelpers.EmbedInQuotes(title.ToLower, False))
		' GenerateConst feeds the UniqueID slot with a value computed from the rendered class
		' names.
		dic.Add("UniqueID", GenerateConst.ToString)

		Dim printerPostfix As String = ""
		' A reference to the PowerPacks assembly switches the printer placeholder to its "PP"
		' variant.
		For Each assemb As Reflection.Assembly In ReferencedAssemblies
			If assemb.FullName.Contains("Microsoft.VisualBasic.PowerPacks.Vs") Then
				printerPostfix = "PP"
				Exit For
			End If
		Next
		dic.Add("PrinterSuffix", printerPostfix)

		' do we have a main procedure?
		Dim mustCallMain As String = ""
		' Only DLLs that use Sub Main get the Call Main() snippet, and inside it the call is
		' guarded by _MyType.
		If RenderAsDll AndAlso UsesSubMain Then
			mustCallMain = OutputCode.FormatCode("§t' Ensure that the Sub Main is invoked (only once) just before using any class in this project§n§n" & _
				  "#If _MyType = ""WindowsForms"" Or _MyType = ""WebControl"" Then§n" & _
				  "§t§tCall Main()§n" & _
				  "#End If§n")
		End If
		dic.Add("EnsureComponentInitialization", mustCallMain)

		' define public instances of all global classes (exposed by Initialize event)
		Dim defaultGlobalInstances As New StringBuilder
		' Each global class gets a lazily created instance. Example: for a global "Util" of type
		' Lib.Util, the module holds m_Util and a Util property that creates it on first Get.
		If GlobalClasses.Values.Count > 0 Then
			OutputCode.AppendCode(defaultGlobalInstances, "§t' Default instances of global classes used by this project§n")
			For Each globalVar As VBSymbol In GlobalClasses.Values
				Dim typeName As String = OutputCode.FormatCode("§0.§1", globalVar.TypeSymbol.ParentSymbol.NetName, globalVar.TypeSymbol.NetName)
				' .NET nested types use "+" in FullName: "Ns.Outer+Inner" becomes
				' "Ns.Outer.Inner". A VB6TranslateAttribute MemberName, when present, replaces the
				' name completely.
				Dim typ As Type = TryCast(globalVar.TypeSymbol.Value, Type)
				If typ IsNot Nothing Then
					typeName = typ.FullName.Replace("+", ".")
					Dim attr As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(typ)
					If attr IsNot Nothing AndAlso String.IsNullOrEmpty(attr.MemberName) = False Then
						typeName = attr.MemberName
					End If
				End If

				OutputCode.AppendCode(defaultGlobalInstances,
									 "§tPrivate m_§0 As §1§n§n" &
									 "§tPublic ReadOnly Property §0() As §1§n" &
									 "§t§tGet§n" &
									 "§t§t§tIf m_§0 Is Nothing Then m_§0 = New §1()§n" &
									 "§t§t§tReturn m_§0§n" &
									 "§t§tEnd Get§n" &
									 "§tEnd Property§n§n", globalVar.NetName, typeName)
			Next
		End If
		dic.Add("DefaultGlobalInstances", defaultGlobalInstances.ToString)

		' define public instances of DataEnvironment classes
		Dim dataEnvironments As New StringBuilder
		' Instance names must contain "_DefInstance", since LastIndexOf returning -1 would make
		' Substring throw. Example: "ClsDE1_DefInstance" gives class "ClsDE1".
		If DataEnvironmentInstances.Count > 0 Then
			OutputCode.AppendCode(dataEnvironments, "' Default instances of DataEnvironment classes used by this project§n")
			For Each Instance As VBSymbol In DataEnvironmentInstances.Values
				' get the plain name of instance, e.g. Dim ClsDataEnvironment1_DefInstance... => ClsDataEnvironment1
				Dim className As String = Instance.GetNetName(Nothing)
				className = className.Substring(0, className.LastIndexOf("_DefInstance"))
				OutputCode.AppendCode(dataEnvironments,
									 "§tPublic ReadOnly Property §0_DefInstance() As §0§n" & _
									 "§t§tGet§n" & _
									 "§t§tReturn §0.DefInstance§n" & _
									 "§t§tEnd Get§n" & _
									 "§tEnd Property§n§n", className)
			Next
		End If
		dic.Add("DataEnvironments", dataEnvironments.ToString)

		' add fixed-length string structures
		Dim strBuilder As New StringBuilder
		' One type is emitted per distinct size, such as VB6FixedString_20 with BUFFERSIZE 20.
		' When FixedStringsAsStructures is off, a Class with a pre-filled buffer is generated.
		' When it is on, a Structure with no field initializer is generated, because VB structures
		' can't initialize instance fields.
		If FixedLengthStringSizes.Count > 0 Then
			Dim mustFixStrings As Boolean = Not (Symbol.GetOption("FixedStringsAsStructures"))
			Dim UseClassOrStruct As String = IIf(mustFixStrings, "Class", "Structure")
			Dim instantiateBuffer As String = IIf(mustFixStrings, "= VB6FixedString.GetEmptyBuffer(BUFFERSIZE)", "")
			OutputCode.AppendCode(strBuilder, "' List of fixed-length string types§n§n")
			For Each strSize As String In FixedLengthStringSizes
				OutputCode.AppendCode(strBuilder,
											  "<StructLayout(LayoutKind.Sequential)> _§n" & _
											  "Public §1 VB6FixedString_§0§n" & _
											  "§tImplements IVB6FixedString§n" & _
											  "§tPrivate Const BUFFERSIZE As Integer = §0§n" & _
											  "§t<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=BUFFERSIZE)> _§n" & _
											  "§tPrivate Buffer As String §2§n§n" & _
											  "§tPublic Property Value() As String Implements IVB6FixedString.Value§n" & _
											  "§t§tGet§n" & _
											  "§t§t§tReturn VB6FixedString.Truncate(Buffer, BUFFERSIZE, ControlChars.NullChar)§n" & _
											  "§t§tEnd Get§n" & _
											  "§t§tSet(ByVal value As String)§n" & _
											  "§t§t§tBuffer = VB6FixedString.Truncate(value, BUFFERSIZE)§n" & _
											  "§t§tEnd Set§n" & _
											  "§tEnd Property§n" & _
											  "§tPublic Function Clone() as VB6FixedString_§0§n" & _
											  "§t§tDim copy As New VB6FixedString_§0()§n" & _
											  "§t§tcopy.Value = Me.Value§n" & _
											  "§t§tReturn copy§n" & _
											  "§tEnd Function§n" & _
											  "End §1§n§n", strSize, UseClassOrStruct, instantiateBuffer)
			Next
		End If
		dic.Add("FixedLengthStringTypes", strBuilder.ToString)

		' customize the content
		Const templateName As String = "VisualBasic6.Support.vb"
		Dim content As String = ResourceUtils.GetManifestResourceFile(templateName)
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		Dim pragma As VBPragma = Symbol.GetChangeVariantToVB6VariantPragma
		If pragma IsNot Nothing Then
			content &= ResourceUtils.GetManifestResourceFile("VisualBasic6.Support.VB6Variant.vb")
		End If

		'remove empty region added as placeholder
		content = Regex.Replace(content, "#Region "".+?""\s+#End Region[ \t]*\r\n", "")
		' Collapses any run of two or more blank or whitespace-only lines into one empty line.
		' Example: "\r\n\r\n\r\n" becomes "\r\n\r\n".
		content = Regex.Replace(content, "([ \t]*\r\n){2,}", ControlChars.CrLf & ControlChars.CrLf)

		' postprocess the resulting code
		Return TranslateHelpers.PostProcessCode(content, Symbol, True, False)
	End Function

	''' <summary>
	''' Generate the content of the VisualBasic6.Support.cs file
	''' </summary>
	''' <returns></returns>
	Private Function GenerateVisualBasic6SupportCS() As String
		' build the dictionary with content
		Dim dic As New Dictionary(Of String, String)
		' Same inputs as the VB generator, plus ProjectName for the C# namespace.
		Dim helpFile As String = Properties.GetValue("HelpFile", "")
		Dim HelpContextID As String = Properties.GetValue("HelpContextID", "0")
		Dim title As String = Properties.GetValue("Title", "")

		dic.Add("ProjectName", NetName)
		dic.Add("HelpFile", TranslateHelpers.EmbedInQuotes(helpFile, False))
		dic.Add("HelpContextID", HelpContextID)
		dic.Add("Title", TranslateHelpers.EmbedInQuotes(title.ToLower, False))
		dic.Add("UniqueID", GenerateConst.ToString)

		Dim printerPostfix As String = ""
		Dim usingPowerPack As String = ""
		For Each assemb As Reflection.Assembly In ReferencedAssemblies
			' In C# the power pack is detected by a different assembly name, and it also needs a
			' using directive.
			If assemb.FullName.Contains("DorteTia.VBPowerPack") Then
				printerPostfix = "PP"
				usingPowerPack = "using DorteTia.VBPowerPack;"
				Exit For
			End If
		Next

		dic.Add("PrinterSuffix", printerPostfix)
		dic.Add("UsingPowerPack", usingPowerPack)

		' do we have a main procedure?
		Dim mustCallMain As String = ""
		' Combined with RenderAsDll, this is true only when StartupObject is "Sub Main". It emits
		' "<SubMainModule>.Main();".
		If RenderAsDll AndAlso UsesSubMainCC Then
			mustCallMain = OutputCode.FormatCode("// Ensure that the Main method is invoked (only once) just before using any class in this project§n" & _
				  "§t§t§0.Main();§n", SubMainModule)
		End If
		dic.Add("EnsureComponentInitialization", mustCallMain)


		' define public instances of all global classes (exposed by Initialize event)
		Dim defaultGlobalInstances As New StringBuilder
		If GlobalClasses.Values.Count > 0 Then
			OutputCode.AppendCode(defaultGlobalInstances, "§t// Default instances of global classes used by this project§n")
			For Each globalVar As VBSymbol In GlobalClasses.Values
				Dim typeName As String = OutputCode.FormatCode("§0.§1", globalVar.TypeSymbol.ParentSymbol.NetName, globalVar.TypeSymbol.NetName)
				Dim typ As Type = TryCast(globalVar.TypeSymbol.Value, Type)
				If typ IsNot Nothing Then
					typeName = typ.FullName.Replace("+", ".")
					Dim attr As VB6TranslateAttribute = GetCustomAttribute(Of VB6TranslateAttribute)(typ)
					If attr IsNot Nothing AndAlso String.IsNullOrEmpty(attr.MemberName) = False Then
						' The VB MemberName being non-empty is the signal, but the C# name comes
						' from MemberNameCS.
						typeName = attr.MemberNameCS
					End If
				End If

				OutputCode.AppendCode(defaultGlobalInstances,
									 "§tprivate static §1 m_§0;§n§n" &
									 "§tpublic static §1 §0§n" &
									 "§t{§n" &
									 "§t§tget§n§t§t{§n§t§t§tif (m_§0 == null)§n" &
									 "§tm_§0 = new §1();§n" &
									 "§t§t§treturn m_§0;§n" &
									 "§t§t}§n§t}§n§n", globalVar.NetName, typeName)
			Next
		End If
		dic.Add("DefaultGlobalInstances", defaultGlobalInstances.ToString)

		' define public instances of DataEnvironment classes
		Dim dataEnvironments As New StringBuilder
		If DataEnvironmentInstances.Count > 0 Then
			OutputCode.AppendCode(dataEnvironments, "// Default instances of DataEnvironment classes used by this project§n")
			For Each Instance As VBSymbol In DataEnvironmentInstances.Values
				' get the plain name of instance, e.g. Dim ClsDataEnvironment1_DefInstance... => ClsDataEnvironment1
				Dim className As String = Instance.GetNetName(Nothing)
				className = className.Substring(0, className.LastIndexOf("_DefInstance"))
				OutputCode.AppendCode(dataEnvironments,
									 "§tpublic static §0 §0_DefInstance§n" & _
									 "§t{§n" & _
									 "§t§tget§n" & _
									 "§t§t{ return §0.DefInstance; }§n" & _
									 "§t}§n", className)
			Next
		End If
		dic.Add("DataEnvironments", dataEnvironments.ToString)

		' add fixed-length string structures
		Dim strBuilder As New StringBuilder
		If FixedLengthStringSizes.Count > 0 Then
			Dim mustFixStrings As Boolean = Not (Symbol.GetOption("FixedStringsAsStructures"))
			Dim UseClassOrStruct As String = IIf(mustFixStrings, "class", "struct")
			' A struct field gets a bare ";", so the line reads "private string Buffer ;" while a
			' class gets the buffer initializer.
			Dim instantiateBuffer As String = IIf(mustFixStrings, "= VB6FixedString.GetEmptyBuffer(BUFFERSIZE);", ";")
			OutputCode.AppendCode(strBuilder, "// List of fixed-length string types§n§n")
			For Each strSize As String In FixedLengthStringSizes
				OutputCode.AppendCode(strBuilder,
											  "[StructLayout(LayoutKind.Sequential)]§n" & _
											  "public §1 VB6FixedString_§0 : IVB6FixedString§n" & _
											  "{§n" & _
											  "§tprivate const int BUFFERSIZE = §0;§n" & _
											  "§t[MarshalAs(UnmanagedType.ByValTStr, SizeConst = BUFFERSIZE)]§n" & _
											  "§tprivate string Buffer §2§n§n" & _
											  "§tpublic string Value§n" & _
											  "§t{§n" & _
											  "§t§tget { return VB6FixedString.Truncate(Buffer, BUFFERSIZE, '\0'); }§n" & _
											  "§t§tset { Buffer = VB6FixedString.Truncate(value, BUFFERSIZE); }§n" & _
											  "§t}§n" & _
											  "§tpublic VB6FixedString_§0 Clone() {§n" & _
											  "§t§tVB6FixedString_§0 copy = new VB6FixedString_§0();§n" & _
											  "§t§tcopy.Value = this.Value;§n" & _
											  "§t§treturn copy;§n" & _
											  "§t}§n}§n§n", strSize, UseClassOrStruct, instantiateBuffer)
			Next
		End If
		dic.Add("FixedLengthStringTypes", strBuilder.ToString)

		' customize the content
		Const templateName As String = "VisualBasic6.Support.cs"
		Dim content As String = ResourceUtils.GetManifestResourceFile(templateName)
		content = TranslateHelpers.ReplacePlaceholders(content, dic)

		Dim pragma As VBPragma = Symbol.GetChangeVariantToVB6VariantPragma
		If pragma IsNot Nothing Then
			content &= ResourceUtils.GetManifestResourceFile("VisualBasic6.Support.VB6Variant.cs")
		End If

		'remove empty region added as placeholder
		content = Regex.Replace(content, "#region "".+?""\s+#endregion[ \t]*\r\n", "")
		' The same blank-line collapsing as the VB generator, applied after the empty lowercase
		' #region blocks are removed.
		content = Regex.Replace(content, "([ \t]*\r\n){2,}", ControlChars.CrLf & ControlChars.CrLf)

		' postprocess the resulting code
		Return TranslateHelpersCS.PostProcessCodeCS(content, Symbol, True, False)

	End Function


	''' <summary>
	''' Generate an ID unique to the current project
	''' </summary>
	Private Function GenerateConst() As Long
		' Builds a feature string from the rendered classes. Example: items Form1 and Class1 give
		' "VisualBasic6_Support;Form1;Class1;". Special C# classes, excluded items and
		' interface-only items add nothing. LibraryInitializer.GetId turns the string, this
		' assembly and the license feature bits into the returned value.
		Dim features As String = "VisualBasic6_Support;"
		If TranslateHelpers.UseCSharp Then features = "VB6Project;"
		For Each item As VBProjectItem In ProjectItems
			'Don't render features corresponding to special classes
			If Functions.IsSpecialCSharpClassName(item.Name) Then Continue For
			If item.MustBeExcluded Then Continue For
			' skip interface-only items
			If item.RenderMode = ClassRenderMode.Interface Then Continue For
			features &= TranslateHelpers.DropSquareBrackets(item.GetNetClassName()) & ";"
		Next
		Dim initializer As New LibraryInitializer
		Return initializer.GetId(Me.GetType.Assembly, features, CInt(LicenseInfo.Current.FeatureBits))
	End Function

#End Region

#Region "Public methods"


	''' <summary>
	''' Read the binary compatibility information of ActiveX DLLs
	''' </summary>
	Friend Sub AnalyzeCompatibleExecutable()
		If Kind <> ProjectKind.ActiveXDll Then Return

		' get the executable directory
		Dim binCompatible As VBPragma = Symbol.SearchPragma("binarycompatibility")
		If binCompatible Is Nothing Then Return

		Dim compatibleExeFile As String = GetProperty("CompatibleEXE32", "")
		Dim compatibilityMode As String = GetProperty("CompatibleMode", "")
		' the pragma can force compatibility with the project's own executable
		If (compatibleExeFile.Length = 0 OrElse compatibilityMode <> "2") AndAlso CBool(binCompatible.Arguments(0)) Then
			compatibleExeFile = GetProperty("ExeName32", "")
			compatibilityMode = "2"
		End If
		If compatibleExeFile.Length = 0 Then Return

		' is compatible mode active?
		If compatibilityMode <> "2" Then Return

		' Relative names resolve against the VB6 project folder. A rooted name wins, as
		' Path.Combine always keeps the second path when it is rooted.
		compatibleExeFile = Path.Combine(FilePath, compatibleExeFile)
		If File.Exists(compatibleExeFile) = False Then Return

		' retrieve the guid and version number from type lib
		Dim asm As Assembly = VBProjectReference.CreateInteropAssembly(compatibleExeFile, "", "", "", Me, "", False, False)
		If asm Is Nothing Then Return

		' read assembly attributes
		Dim tlVersion As TypeLibVersionAttribute = GetCustomAttribute(Of TypeLibVersionAttribute)(asm)
		Dim attrTLGuid As GuidAttribute = GetCustomAttribute(Of GuidAttribute)(asm)

		' Both the version and GUID attributes must be present, or none of the IDs are taken.
		If tlVersion Is Nothing Then Return
		If attrTLGuid Is Nothing Then Return

		Me.TypeLibVersion = New Version(tlVersion.MajorVersion, tlVersion.MinorVersion)
		Me.TypeLibGuid = attrTLGuid.Value

		' Each type that has a Guid is examined. Enums and value types are stored under their own
		' name with only a ClassID. Classes must end in "Class", which is stripped, so
		' "CustomerClass" becomes "Customer". The interface with that base name must have a Guid
		' and name this type as its CoClass.
		For Each ty As Type In GetAssemblyTypes(asm, False)
			Dim attrClassID As GuidAttribute = GetCustomAttribute(Of GuidAttribute)(ty)
			If attrClassID Is Nothing Then Continue For
			Dim clsName As String = ty.Name
			Dim ci As New ComClassInfo
			ci.ClassID = attrClassID.Value
			If ty.IsEnum OrElse ty.IsValueType Then
				ComClassInfos.Add(clsName, ci)
				Continue For
			End If

			If clsName.EndsWith("Class") = False Then Continue For
			clsName = clsName.Remove(clsName.Length - 5)

			' look for the corresponding interface
			Dim tyItf As Type = asm.GetType(ty.Namespace & "." & clsName)
			' Stays Nothing unless an interface with the base name is found.
			Dim attrInterfaceID As GuidAttribute = Nothing
			If tyItf IsNot Nothing Then
				attrInterfaceID = GetCustomAttribute(Of GuidAttribute)(tyItf)
				Dim attrCoClass As CoClassAttribute = GetCustomAttribute(Of CoClassAttribute)(tyItf)
				' An interface with no Guid is treated as private. Any type whose CoClass is not
				' this class is also rejected.
				If tyItf.IsInterface AndAlso attrInterfaceID Is Nothing Then
					' interface is private: skip it
					tyItf = Nothing
				ElseIf attrCoClass IsNot Nothing AndAlso attrCoClass.CoClass Is ty Then
					' ok, this is the right interface
				Else
					' don't use this class name
					tyItf = Nothing
				End If
			End If

			' The candidate interface is resolved again by the same name if the first check
			' rejected it.
			If tyItf Is Nothing Then
				tyItf = asm.GetType(ty.Namespace & "." & clsName)
				If tyItf IsNot Nothing Then
					attrInterfaceID = GetCustomAttribute(Of GuidAttribute)(tyItf)
					Dim attrCoClass As CoClassAttribute = GetCustomAttribute(Of CoClassAttribute)(tyItf)
					If tyItf.IsInterface AndAlso attrInterfaceID Is Nothing Then
						' interface is private: skip it
						tyItf = Nothing
					ElseIf attrCoClass IsNot Nothing AndAlso attrCoClass.CoClass Is ty Then
						' ok, this is the right interface
					Else
						' don't use this class name
						tyItf = Nothing
					End If
				End If
			End If

			' skip ghost class
			If tyItf Is Nothing Then Continue For

			ci.InterfaceID = attrInterfaceID.Value
			' look for the source interface
			Dim attrItf As ComSourceInterfacesAttribute = GetCustomAttribute(Of ComSourceInterfacesAttribute)(ty)
			' The events ID comes from the ComSourceInterfaces attribute and stays "" when the
			' attribute or its type is missing.
			Dim tyEvent As Type = Nothing
			If attrItf IsNot Nothing Then
				tyEvent = asm.GetType(attrItf.Value)
				If tyEvent IsNot Nothing Then
					Dim attrEventID As GuidAttribute = GetCustomAttribute(Of GuidAttribute)(tyEvent)
					If attrEventID IsNot Nothing Then ci.EventsID = attrEventID.Value
				End If

			End If
			' Registered under the stripped name, such as "Customer".
			ComClassInfos.Add(clsName, ci)

		Next


	End Sub

	''' <summary>
	''' Determine if the original VB6 classes has a COM interface used by client programs (and therefore
	''' published as such in the .tlb file) or if it was just an internal COM interface for internal use only
	''' </summary>
	Public Function MustPreserveCompatibility() As Boolean
		' True as soon as any COM identity was captured, which turns on COM interop in the
		' generated project.
		Return Not ComClassInfos Is Nothing AndAlso ComClassInfos.Count > 0
	End Function

#Region "Additional text file"

	Public Function CreatePragmaFileText() As String
		Dim sb As New StringBuilder

		If RenderAsDll = False Then
			' add the text about app framework pragma as first entry
			sb.Append(OutputCode.FormatCode("' TODO: Uncomment the next ##EnableAppFramework pragma if the application has a splash screen and execution hangs on such a splash screen,§n" &
							   "' or if the application exits abruptly after displaying the splash screen, or if you want to take advange of Windows XP visual styles.§n" &
							   "' IMPORTANT: Replace the first two parameters with actual form names.§n" &
							   "' '## EnableAppFramework <mainform name>, <splashform name>, True§n§n"))
		End If

		' collect all data files with extensions typically found in data folders
		Dim datafilesMsg As String = OutputCode.FormatCode("' The following file/folders appear to be or contain data files that might be required by the migrated .NET application.§n" &
							   "' Please edit these pragmas to include/exclude files as necessary. You can also use * and ? wildcards to include multiple files with one pragma.§n")
		' Only the top folder is scanned. Example: "C:\app\data.mdb" with FilePath "C:\app" gives
		' "'## AddDataFile data.mdb", since the path is cut one character past FilePath.
		For Each dataFile As String In Directory.GetFiles(FilePath, "*.*", SearchOption.TopDirectoryOnly)
			If ParseHelpers.IsDataFile(dataFile) Then
				sb.Append(datafilesMsg)
				sb.AppendLine("'## AddDataFile " & dataFile.Substring(FilePath.Length + 1))
				' The explanatory header is cleared after its first use, so it appears only once,
				' before the first data file.
				datafilesMsg = ""
			End If
		Next

		Return sb.ToString
	End Function

#End Region

#End Region

#Region "TraceCode support"

	''' <summary>
	''' Count for the occurrences of a pattern in all .vb files in this project
	''' </summary>
	Private Function GetMatchCount(pattern As String, Optional includeDesigners As Boolean = False) As Integer
		' Counts non-overlapping, case-insensitive matches in each item's generated code, and in
		' designer code when asked.
		Dim totMatches As Integer = 0
		Dim rx As New Regex(pattern, RegexOptions.IgnoreCase)
		For Each item As VBProjectItem In Me.ProjectItems
			totMatches += rx.Matches(item.NetCodeText).Count
			' look into designer code, if any
			If includeDesigners AndAlso item.HasDesigner Then
				totMatches += rx.Matches(item.NetDesignerText).Count
			End If
		Next
		Return totMatches
	End Function

	''' <summary>
	''' Insert code for tracing events in controls and user procedures
	''' </summary>
	Public Sub InsertTraceCode()
		' ensure the modules are aware of actual VB libraries
		CreateVBLibrarySymbols()

		' by default we always migrate app trace information
		Dim addAppTrace As Boolean = True

		' add trace code in all source files in project
		For Each item As VBProjectItem In Me.ProjectItems
			' Adds trace code to each item first. The project-level AppTrace module and the
			' library reference are then added to the in-memory VB6 project text.
			item.InsertTraceCode(addAppTrace)
		Next

		' Always True here, so the AppTrace module is always added.
		If addAppTrace Then
			' add the AppTrace base file
			Dim moduleFile As String = Path.Combine(FilePath, "VBMigrationPartner_AppTrace.bas")
			' A one-line .bas module is written into the VB6 project folder; it declares a global
			' AppTrace instance.
			Dim content As String = OutputCode.FormatCode("Attribute VB_Name = ""§0""§nPublic AppTrace As New VB6AppTrace§n", MODULE_NAME)
			File.WriteAllText(moduleFile, content)

			' insert a module entry before the first Form, Class, UserControl clause
			Dim m As Match = Regex.Match(FileText, "\b(Form|Class|UserControl)=", RegexOptions.IgnoreCase)
			' The Module entry is inserted before the first Form, Class or UserControl line. If
			' none exists, the item is still added to ProjectItems but not to FileText.
			If m.Success Then
				' Uses the "Module=name; file" form that ParseProjectFile's Module pattern reads
				' back.
				FileText = FileText.Insert(m.Index, OutputCode.FormatCode("Module=§0; §0.bas§n", MODULE_NAME))
			End If

			' add the new projectItem to the project, and the project file as well
			Dim projItem As New VBProjectItem(moduleFile, ProjectItemKind.Module, Me)
			' The name is what RemoveTraceCode later uses to find and remove this item.
			projItem.Name = MODULE_NAME
			ProjectItems.Add(projItem)
		End If

		' add the trace component reference if not already there
		If Me.FileText.Contains(TraceGuid) = False Then
			' insert the Guid of our TraceLib component just after the Type= entry
			Dim text As String = OutputCode.FormatCode("Reference=*\G{§0}#1.0#0#C:\Program Files\DorteTia\DorteTia VB Migration Partner\VB6TraceLib.dll#VB6TraceLib§n", TraceGuid)
			' The reference line goes right after the "Type=" line.
			Dim m As Match = Regex.Match(FileText, "\bType=\w+\r\n")
			If m.Success Then
				FileText = FileText.Insert(m.Index + m.Length, text)
			Else
				' insert the new entry at the beginning of the reference section, if no Type= entry is found
				Dim p As Integer = FileText.IndexOf("Reference=*")
				' Otherwise it goes before the first existing reference. A reference at position 0
				' or no reference at all leaves the text unchanged.
				If p > 0 Then FileText = FileText.Insert(p, text)
			End If
		End If

	End Sub

	''' <summary>
	''' Removes the trace library reference line from FileText and strips trace code from every
	''' item. If the AppTrace module is present, its Module line, its project item and its .bas file
	''' are removed as well.
	''' </summary>
	Public Sub RemoveTraceCode()
		' Matches from the reference prefix and the TraceGuid up to the end of that line. The
		' backslash and brace are escaped for the regex.
		Dim expression As String = "Reference=\*\\G\{" & TraceGuid & ".+?\r\n"
		FileText = Regex.Replace(FileText, expression, "", RegexOptions.IgnoreCase)

		Dim modItem As VBProjectItem = Nothing
		For Each item As VBProjectItem In Me.ProjectItems
			item.RemoveTraceCode()
			If item.Name = MODULE_NAME Then modItem = item
		Next

		' remove the root module name
		If modItem IsNot Nothing Then
			' remove the Module entry from project file
			Dim text As String = OutputCode.FormatCode("Module=§0; §0.bas§n", MODULE_NAME)
			' The Module line built here is the same text that InsertTraceCode inserted.
			FileText = Regex.Replace(FileText, text, "", RegexOptions.IgnoreCase)
			' remove the module item
			Me.ProjectItems.Remove(modItem)
			' The generated .bas file is deleted from disk once the item has left the project.
			TranslateHelpers.FileDelete(modItem.FileName)
		End If

	End Sub

#End Region

   End Class
