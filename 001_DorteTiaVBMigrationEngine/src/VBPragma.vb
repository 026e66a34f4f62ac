Imports System.Text.RegularExpressions

#Const PRO = True
#Region "VBPragma"
''' <summary>
''' Defines a pragma.
''' </summary>
Public Class VBPragma

	Public Const DefaultPrefix As String = "'##"
	''' <summary>
	''' Shared by all instances and changed only through SetPrefix, which also rebuilds rePragma so
	''' the two stay in step.
	''' </summary>
	Public Shared Prefix As String


#Region "Pragma Definition"
	'-----------------------------------------------------------------
	' Valid Pragmas
	'-----------------------------------------------------------------
	Public Const ProjectScope As String = "project:"

	''' <summary>
	''' These names are lowercase because the constructor lowercases the parsed name before
	''' comparing it with them in Select Case.
	''' </summary>
	Public Const SetPragmaPrefix = "setpragmaprefix"
	Public Const SetLanguage = "setlanguage"
	Public Const ProjectKind = "projectkind"
	Public Const ReuseResxFiles = "reuseresxfiles"
	Public Const EnableAppFramework = "enableappframework"

	Public Const AddDisposableType = "adddisposabletype"
	Public Const AddReference = "addreference"
	Public Const AddProjectReference = "addprojectreference"
	Public Const AddSourceFile = "addsourcefile"
	Public Const AddDataFile = "adddatafile"
	Public Const AddImports = "addimports"
	Public Const AddLibraryPath = "addlibrarypath"
	Public Const ApplyRenameRules = "applyrenamerules"

	Public Const ImportTypeLib = "importtypelib"
	Public Const AssemblyKeyFile = "assemblykeyfile"
	Public Const BinaryCompatibility = "binarycompatibility"
	Public Const VariantConversionSupport = "variantconversionsupport"
	Public Const ClassRenderMode = "classrendermode"

	Public Const ExcludeCurrentFile = "excludecurrentfile"
	Public Const GenerateEventDispatchers = "generateeventdispatchers"
	Public Const DeclareImplicitVariables = "declareimplicitvariables"

	Public Const AutoDispose = "autodispose"
	Public Const AutoNew = "autonew"
	Public Const InferType = "infertype"
	Public Const UseTryCatch = "usetrycatch"

	Public Const SetName = "setname"
	Public Const SetType = "settype"
	Public Const AssumeType = "assumetype"
	Public Const ChangeType = "changetype"
	Public Const ArrayBounds = "arraybounds"
	Public Const ArrayRank = "arrayrank"
	Public Const ShiftIndexes = "shiftindexes"
	Public Const SetStringSize = "setstringsize"
	Public Const FixParamArray = "fixparamarray"
	Public Const UseSystemString = "usesystemstring"
	Public Const AddAttribute = "addattribute"
	Public Const UseByval = "usebyval"
	Public Const MergeInitialization = "mergeinitialization"
	Public Const AutoProperty = "autoproperty"
	Public Const DesignTimeSerialization = "designtimeserialization"
	Public Const ThreadSafe = "threadsafe"
	Public Const LogicalOps = "logicalops"
	Public Const MergeIfs = "mergeifs"
	Public Const ConvertGosubs = "convertgosubs"
	Public Const NullSupport = "nullsupport"
	Public Const DefaultMemberSupport = "defaultmembersupport"
	Public Const LateBoundProperties = "lateboundproperties"
	Public Const LateBoundMethods = "lateboundmethods"
	Public Const LateBoundVariantMembers = "lateboundvariantmembers"
	Public Const WrapDeclareWithCallbacks = "wrapdeclarewithcallbacks"
	Public Const PreservePropertyAssignmentKind = "preservepropertyassignmentkind"
	Public Const FixRemarks = "fixremarks"

	Public Const KeepObsoleteProperties = "keepobsoleteproperties"
	Public Const FormFont = "formfont"
	Public Const ReplaceFont = "replacefont"
	Public Const ReplaceFontSize = "replacefontsize"
	Public Const WriteProperty = "writeproperty"
	Public Const BringToFront = "bringtofront"
	Public Const SendToBack = "sendtoback"
	Public Const TranslateProperties = "translateproperties"
	Public Const TranslateEvents = "translateevents"
	Public Const IgnoreMembers = "ignoremembers"
	Public Const ChangeProperty = "changeproperty"

	Public Const ParseReplace = "parsereplace"
	Public Const InsertStatement = "insertstatement"
	Public Const ReplaceStatement = "replacestatement"

	Public Const [Rem] = "rem"
	Public Const Note = "note"

	Public Const ParseMode = "parsemode"
	Public Const OutputMode = "outputmode"
	Public Const PreProcess = "preprocess"
	Public Const PostProcess = "postprocess"
	Public Const PreInclude = "preinclude"
	Public Const PostInclude = "postinclude"
	Public Const RemoveUnusedMembers = "removeunusedmembers"
	Public Const RemoveUnreachableCode = "removeunreachablecode"
	Public Const PreCommand = "precommand"
	Public Const PostCommand = "postcommand"

	Public Const DisableMessages = "disablemessages"
	Public Const EnableMessages = "enablemessages"
	Public Const DisableMessage = "disablemessage"
	Public Const EnableMessage = "enablemessage"
	Public Const MarkAsReferenced = "markasreferenced"
	Public Const MarkPublicAsReferenced = "markpublicasreferenced"
	Public Const SetTag = "settag"

	Public Const SetOption = "setoption"
	Public Const UseNetMethods = "usenetmethods"

	'-----------------------------------------------------------------
	'Pragma arguments
	'-----------------------------------------------------------------
	Public Const CSharpOption = "csharpoption"

	'Project options
	Public Const Option_DisableInitializeOptimization = "DisableInitializeOptimization"
	Public Const Option_ExcludeMethodBody = "ExcludeMethodBody"
	Public Const Option_FixedStringsAsStructures = "FixedStringsAsStructures"
	Public Const Option_InitReturnValue = "InitReturnValue"
	Public Const Option_RemarkMethodBody = "RemarkMethodBody"
	Public Const Option_VariantContainsArray = "VariantContainsArray"

	'Method options
	Public Const CSharp_AssumeConcatenation = "AssumeConcatenation"
	Public Const CSharp_AssumeStringComparison = "AssumeStringComparison"
	Public Const CSharp_ConvertOnErrorGoto = "ConvertOnErrorGoto"
	Public Const CSharp_ConvertOnErrorResumeNext = "ConvertOnErrorResumeNext"
	Public Const CSharp_ExplicitInterfaceImplementation = "ExplicitInterfaceImplementation"
	Public Const CSharp_ForceConversions = "ForceConversions"
	Public Const CSharp_OptimizeForEach = "OptimizeForEach"
	Public Const CSharp_OverloadsForByval = "OverloadsForByval"
	Public Const CSharp_OverloadsForOptional = "OverloadsForOptional"
	Public Const CSharp_UseCast = "UseCast"
	Public Const CSharp_UseObject = "UseObject"
	Public Const CSharp_UseNetTypes = "UseNetTypes"
	Public Const CSharp_UseOut = "UseOut"
	Public Const CSharp_FPDivision = "FPDivision"

#End Region

	'Pragma properties
	Public ReadOnly Name As String
	Public ReadOnly Text As String
	Public ReadOnly Arguments() As String
	Public ReadOnly Scope As String
	Public ReadOnly IsValid As Boolean
	Public ReadOnly SyntaxInfo As VBPragmaInfo
	Public ReadOnly MinLevel As Integer
	Public ReadOnly IsDisabled As Boolean

	''' <summary>
	''' When True, IsPragma reports False for every line, whatever the prefix regex says.
	''' </summary>
	Public Shared PragmasAreDisabled As Boolean
	Private Shared rePragma As Regex
	''' <summary>
	''' Alternatives in order are a quoted string with doubled quotes, an empty item before a comma,
	''' and any other text up to the next comma or the end. For example, "a,b", ,c gives the three
	''' raw items "a,b" (still quoted), an empty item and c. An empty text gives no items.
	''' </summary>
	Private Shared reArguments As New Regex("\s*(?<arg>""(""""|[^""])*?""|.{0}(?=,)|.+?)\s*(,|$)")

	Shared Sub New()
		'initializes Pragma prefix
		SetPrefix(DefaultPrefix)
	End Sub

	''' <summary>
	''' The prefix is put into the pattern unescaped, so it is read as regex syntax; for that reason
	''' the SetPragmaPrefix argument is checked with IsValidRegex.
	''' </summary>
	Friend Shared Sub SetPrefix(Optional ByVal newPrefix As String = DefaultPrefix)
		VBPragma.Prefix = newPrefix
		' Captures an optional explicit "project:" scope, then the name as the first run of
		' non-space characters, then the rest of the line as the text. Matching ignores case.
		rePragma = New Regex("^\s*" & newPrefix & "(?!#)\s*(?<scope>" & ProjectScope & ")?(?<name>\S+)(?<text>.*)",
			RegexOptions.IgnoreCase)
	End Sub

	''' <summary>
	''' Kept only so the placeholder callback can resolve VB6PROJECTPATH from the symbol passed to
	''' the constructor.
	''' </summary>
	Private SaveContext As VBSymbol

	''' <summary>
	''' Determines whether a line of code is a valid Pragma.
	''' </summary>
	Public Shared Function IsPragma(ByVal text As String) As Boolean
		If PragmasAreDisabled OrElse Not rePragma.IsMatch(text) Then Return False
		Return True
	End Function

	''' <summary>
	''' Initializes the pragma object.
	''' </summary>
	Public Sub New(ByVal code As String, ByVal context As VBSymbol)
		' This assumes the line already passed IsPragma. If it does not match, every group is
		' empty and the name lookup below fails.
		Dim m As Match = rePragma.Match(code)
		Dim pragmaScope As String = m.Groups("scope").Value.ToLower()
		Dim pragmaName As String = m.Groups("name").Value.ToLower()
		Dim pragmaText As String = m.Groups("text").Value.Trim()
		Dim valid As Boolean
		Dim pos As Integer
		Dim behavior As PragmaBehavior
		Dim shouldReplace As Boolean
		Dim arg As String
		Dim args As New List(Of String)
		Dim pragmaInfo As VBPragmaInfo

		' Must be set before the placeholder replacement, because the callback reads it.
		Me.SaveContext = context

		'replace {%name%} placeholders with their values
		pragmaText = Regex.Replace(pragmaText, "{%(?<name>.+?)%}",
			AddressOf ReplaceEnvironmentVariables_CBK)

#If PRO Then
		' A dotted name without an explicit scope is split at its last dot. For example,
		' "sub.autonew" gives the scope "sub" and the name "autonew". A dot at index 0 does not
		' split the name.
		pos = pragmaName.LastIndexOf("."c)
		If pragmaScope.Length = 0 AndAlso pos > 0 Then
			pragmaScope = pragmaName.Substring(0, pos)
			pragmaName = pragmaName.Substring(pos + 1)
		End If
#End If

		valid = False
		behavior = PragmaBehavior.AssociateAtParsing
		shouldReplace = False

		'get arguments
		For Each m In reArguments.Matches(pragmaText)
			' Each match gives one raw item. After the quotes are removed and doubled quotes are
			' collapsed, the quoted item "say ""hi""" becomes: say "hi".
			arg = m.Groups("arg").Value
			'if double quotes surround the string, remove them
			arg = DeleteDelimiters(arg, """", Nothing)
			'if double quotes are escaped, unescape them
			arg = arg.Replace("""""", """")
			args.Add(arg)
		Next

		pragmaInfo = Nothing

		'if not a valid pragma name, exit
		If Not VBPragmaInfo.PragmaDictionary.TryGetValue(pragmaName.ToLower, pragmaInfo) Then
			' An unknown name leaves IsValid False and every other field unset.
			Exit Sub
		End If

		'if not licensed do not enable it
		If LicenseInfo.Current.Edition < pragmaInfo.Level Then
			MinLevel = pragmaInfo.Level
			Exit Sub
		End If

		'if scope is not valid, exit
		If Not pragmaInfo.ScopeRegex.IsMatch(pragmaScope) Then
			' The scope regex is anchored and ignores case. An empty scope passes only if the
			' rule's validScopes pattern allows an empty string.
			Exit Sub
		End If

		'verify arguments, unless the only parameter accepts any value
		If pragmaInfo.Parameters.Count = 1 AndAlso
			Functions.IsAnyOf(pragmaInfo.Parameters(0).ValidationRegex.ToString(), "^.+$", "^.*$") Then
			'skip
		Else
			'verify minimum number of arguments
			If args.Count < pragmaInfo.MinArgs Then Exit Sub
			'verify validity
			If args.Count > pragmaInfo.Parameters.Count Then Exit Sub
			' Missing and empty items take the parameter default. For example, with 3 parameters
			' and MinArgs 1, the items ["x"] become ["x", default1, default2], and each is then
			' matched against its own anchored regex.
			For pos = 0 To pragmaInfo.Parameters.Count - 1
				If pos >= args.Count Then
					args.Add(pragmaInfo.Parameters(pos).DefaultValue)
				ElseIf String.IsNullOrEmpty(args(pos)) Then
					args(pos) = pragmaInfo.Parameters(pos).DefaultValue
				End If
				If Not pragmaInfo.Parameters(pos).ValidationRegex.IsMatch(args(pos)) Then Exit Sub
			Next
		End If
		If pragmaScope.Length = 0 AndAlso
			pragmaInfo.ScopeRegex.ToString = OutputCode.FormatString("^(§0|)$", ProjectScope) Then
			pragmaScope = ProjectScope
		Else
			Select Case pragmaName
				Case SetOption
					' This option always goes to project scope, whatever scope the rule allows.
					If Functions.IsAnyOf(args(0), Option_FixedStringsAsStructures) Then
						pragmaScope = ProjectScope
					End If
			End Select
		End If
		Select Case pragmaName
			Case PreProcess, PostProcess			'validate search and replace patterns
				If Not IsValidRegex(args(0), Regex.Unescape(args(1))) Then Exit Sub
				If Not IsValidRegex(args(4)) Then Exit Sub
			Case ShiftIndexes
				' "False" narrows the argument to a pattern that accepts only digits, spaces and
				' arithmetic operators. "True" accepts any text. Any other value must itself
				' compile as a regex.
				If EqualStrings(args(0), "False") Then
					args(0) = "^[0-9+\-\*\\\/ ]+$"
				ElseIf EqualStrings(args(0), "True") Then
					args(0) = ".+"
				ElseIf Not IsValidRegex(args(0)) Then
					Exit Sub
				End If
			Case AddLibraryPath
				If Not IsValidRegex(args(2)) Then Exit Sub
			Case SetPragmaPrefix
				If Not IsValidRegex(args(0)) Then Exit Sub
			Case LateBoundProperties, LateBoundVariantMembers
				If Not IsValidRegex(args(0)) Then Exit Sub
				If Not IsValidRegex(args(1)) Then Exit Sub
			Case LateBoundMethods
				If Not IsValidRegex(args(0)) Then Exit Sub
				If Not IsValidRegex(args(1)) Then Exit Sub
				If Not IsValidRegex(args(2)) Then Exit Sub
			Case ChangeProperty
				If Not IsValidRegex(args(2)) Then Exit Sub
				If Not IsValidRegex(args(3)) Then Exit Sub
			Case UseNetMethods
				If Not IsValidRegex(args(0)) Then Exit Sub
		End Select

		'check whether this pragma has been disabled
		Me.IsDisabled = VB6Library.DebugHelpers.DisabledPragmasRegex.IsMatch(pragmaName)

		' These fields are assigned only here, after every check has passed, so an early exit
		' leaves them Nothing or default.
		Me.Name = pragmaName
		Me.Scope = pragmaScope
		Me.Text = pragmaText
		Me.Arguments = args.ToArray()
		Me.IsValid = Not Me.IsDisabled
		Me.SyntaxInfo = pragmaInfo

	End Sub

	Private Function ReplaceEnvironmentVariables_CBK(ByVal ma As Match) As String
		' Placeholder names ignore case because of ToUpper. DATE and TIME use the current short
		' date and time formats.
		Dim varName As String = ma.Groups("name").Value.ToUpper()

		Select Case varName
			Case "DATE"
				Return FormatDateTime(Now, DateFormat.ShortDate)
			Case "TIME"
				Return FormatDateTime(Now, DateFormat.ShortTime)
			Case "VB6PROJECTPATH"
				' Returns the folder of a project item's file, or the FilePath of a project, when
				' the context belongs to a project. Otherwise it yields Nothing.
				If SaveContext IsNot Nothing AndAlso SaveContext.GetProjectSymbol() IsNot Nothing Then
					Dim projectItem As VBProjectItem = TryCast(SaveContext.Value, VBProjectItem)
					If projectItem IsNot Nothing Then
						Return IO.Path.GetDirectoryName(projectItem.FileName)
					End If
					Dim project As VBProject = TryCast(SaveContext.Value, VBProject)
					If project IsNot Nothing Then
						Return project.FilePath
					End If
				End If
				Return Nothing
			Case Else
				' Any other name is read from the process environment, and an unset variable
				' yields Nothing.
				Return Environment.GetEnvironmentVariable(varName)
		End Select
	End Function

	''' <summary>
	''' Returns True if this pragma can only appear in the Pragmas file.
	''' </summary>
	Public Function CanOnlyAppearInPragmasFile() As Boolean
		' Any name not listed below falls through and returns False, the default Boolean result.
		Select Case Me.Name
			Case AddLibraryPath, ImportTypeLib, SetPragmaPrefix, PreCommand
				Return True
		End Select
		If Me.Name = PreProcess AndAlso Me.Scope = ProjectScope Then
			Return True
		End If
		If Me.Name = SetOption AndAlso Functions.IsAnyOf(Me.Arguments(0), _
			Option_ExcludeMethodBody) AndAlso Me.Scope = ProjectScope Then
			Return True
		End If
	End Function

	''' <summary>
	''' Only "false" and "0" count as False, so any other value, such as "no" or an empty string,
	''' gives True.
	''' </summary>
	Public Function GetBooleanArgument(ByVal index As Integer) As Boolean
		Return Not Functions.IsAnyOf(Me.Arguments(index), "false", "0")
	End Function

	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		If TypeOf obj Is VBPragma Then
			Dim other As VBPragma = DirectCast(obj, VBPragma)
			Return Me.Name = other.Name AndAlso Me.Text = other.Text
		Else
			Return MyBase.Equals(obj)
		End If
	End Function

	Private Function IsValidRegex(ByVal searchPattern As String, _
		Optional ByVal replacePattern As String = Nothing) As Boolean
		Try
			' Compiling and running the pattern on a fixed sample string makes a malformed pattern
			' throw, which is reported as False.
			Dim ignore As Boolean = Regex.IsMatch("abcde", searchPattern)
		Catch ex As Exception
			Return False
		End Try
		' The replacement is tested only when one is given, using the same sample text.
		If Not String.IsNullOrEmpty(replacePattern) Then
			Try
				Dim ignore As String = Regex.Replace("abcde", searchPattern, replacePattern)
			Catch ex As Exception
				Return False
			End Try
		End If
		Return True
	End Function

End Class
#End Region

#Region "VBPragmaCollection"
''' <summary>
''' Defines a list of qualifiers.
''' </summary>
Public Class VBPragmaCollection
	Inherits List(Of VBPragma)

	Public Parent As VBPragmaCollection

	Sub New(ByVal parent As VBPragmaCollection)
		Me.Parent = parent
	End Sub

	Public Overloads Function Contains(ByVal pragma As VBPragma) As Boolean
		For Each item As VBPragma In Me
			If EqualStrings(item.Name, pragma.Name) Then Return True
		Next
	End Function

	Public Overloads Function Search(ByVal name As String, ByVal ParamArray arguments() As Object) As VBPragma
		Dim i As Integer = Me.Count - 1
		Dim pragmaInfo As VBPragmaInfo

		While i >= 0
			Dim pragma As VBPragma = Me(i)
			i -= 1
			If Not EqualStrings(name, pragma.Name) Then Continue While
			If arguments.Length > pragma.Arguments.Length Then Continue While
			For n As Integer = 0 To arguments.Length - 1
				If Not EqualStrings(pragma.Arguments(n), arguments(n).ToString) Then GoTo NextPragma
			Next
			Return pragma
NextPragma:
		End While

		'search parent if recursion enabled
		pragmaInfo = VBPragmaInfo.PragmaDictionary(name.ToLower)
		If Me.Parent IsNot Nothing AndAlso pragmaInfo.Recurse Then
			Return Me.Parent.Search(name, arguments)
		End If

	End Function

End Class
#End Region

#Region "VBPragmaInfo"
''' <summary>
''' Defines the rules for one qualifier.
''' </summary>
Public Class VBPragmaInfo
	Implements IComparable

	''' <summary>
	''' Filled once by the shared constructor and sorted by name through CompareTo.
	''' </summary>
	Public Shared ReadOnly AllPragmas As New List(Of VBPragmaInfo)
	''' <summary>
	''' Keyed by lowercase name, which is how VBPragma and Search look rules up.
	''' </summary>
	Friend Shared ReadOnly PragmaDictionary As New Dictionary(Of String, VBPragmaInfo)

	Public ReadOnly Name As String
	Public ReadOnly ScopeRegex As Regex
	Public ReadOnly MinArgs As Integer
	Public ReadOnly MultiAllowed As Boolean
	Public ReadOnly Behavior As PragmaBehavior
	Public ReadOnly Description As String
	Public ReadOnly Parameters As New List(Of VBPragmaParameterInfo)
	Public ReadOnly Recurse As Boolean
	Public ReadOnly NoQuotes As Boolean
	Public ReadOnly Level As Integer

	Shared Sub New()
		Dim doc As New Xml.XmlDocument
		doc.LoadXml(ResourceUtils.GetManifestResourceFile("VBPragmaInfos.xml"))
		For Each el As Xml.XmlElement In doc.SelectNodes("//pragmas/pragma")
			Dim info As New VBPragmaInfo(el)
			AllPragmas.Add(info)
			PragmaDictionary.Add(info.Name.ToLower, info)
		Next
		AllPragmas.Sort()
	End Sub

	Private Sub New(ByVal elem As Xml.XmlElement)
		Dim lev As String

		'load from XML
		Me.Name = elem.GetAttribute("name")
		' Anchored on both ends and case-insensitive, so validScopes must describe the whole scope
		' string, including the empty one.
		Me.ScopeRegex = New Regex("^" & elem.GetAttribute("validScopes") & "$", RegexOptions.IgnoreCase)
		Me.MinArgs = CInt(elem.GetAttribute("minArgs"))
		Me.MultiAllowed = CBool(elem.GetAttribute("multiAllowed"))
		Me.Behavior = ParseEnum(Of PragmaBehavior)(elem.GetAttribute("behavior"))
		Me.Description = OutputCode.FormatCode(StripRedundantWhiteSpaces(elem.GetElementsByTagName("description")(0).InnerText))
		' Recursion is on unless the attribute is exactly "true". The same exact test applies to
		' noQuotes.
		Me.Recurse = elem.GetAttribute("dontRecurse") <> "true"
		Me.NoQuotes = elem.GetAttribute("noQuotes") = "true"
		lev = elem.GetAttribute("lev")
		' A missing or non-numeric lev leaves Level at 0, which any license edition of 0 or above
		' satisfies.
		If IsNumeric(lev) Then
			Me.Level = CInt(lev)
		End If

		For Each paramElem As Xml.XmlElement In elem.SelectNodes("params/param")
			Me.Parameters.Add(New VBPragmaParameterInfo(paramElem))
		Next

	End Sub

	Public Overrides Function ToString() As String
		Return Me.Name
	End Function

	''' <summary>
	''' Used by AllPragmas.Sort; any object that is not a VBPragmaInfo makes the DirectCast throw.
	''' </summary>
	Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
		Return Me.Name.CompareTo(DirectCast(obj, VBPragmaInfo).Name)
	End Function

End Class
#End Region

#Region "VBPragmaParametersInfo"
''' <summary>
''' Defines an argument for a pragma.
''' </summary>
Public Class VBPragmaParameterInfo

	Public ReadOnly Name As String
	Public ReadOnly ValidationRegex As Regex
	Public ReadOnly DefaultValue As String
	Public ReadOnly Description As String

	Friend Sub New(ByVal elem As Xml.XmlElement)
		Me.Name = elem.GetAttribute("name")
		' Anchoring turns validValues ".+" into "^.+$", the exact text VBPragma checks for when it
		' skips argument validation.
		Me.ValidationRegex = New Regex("^" & elem.GetAttribute("validValues") & "$", _
			RegexOptions.IgnoreCase)
		' XmlElement.GetAttribute returns an empty string for a missing attribute, so the default
		' is then empty rather than Nothing.
		Me.DefaultValue = CStr(elem.GetAttribute("default"))
		' Expects at least one description child element and uses the first one's text.
		Me.Description = OutputCode.FormatCode(StripRedundantWhiteSpaces(elem.GetElementsByTagName("description")(0).InnerText))
	End Sub

End Class
#End Region
