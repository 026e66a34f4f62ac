Imports DorteTia.VB6Library
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Represents a project reference for a given project
''' </summary>
Public Class VBProjectReference
    Public ReadOnly Project As VBProject               'VB6 project containing this reference 
    Public ReadOnly Solution As VBSolution             'VB6 solution containing this reference 
    Public Name As String               'TypeLibrary Name "VBLIBNAME" (or VBUnknown)
    Public Kind As ProjectReferenceKind = ProjectReferenceKind.Unknown 'VBLibrary, ActiveX, Project, Unknown
    Public NamespaceName As String      'This is the their project name 
    Public ReadOnly Version As String            'Version of this TypeLibrary*ActiveX "9.9" 
    Public ReadOnly TypeLibName As String        'Windows 'TypeLib Name Dlls/Executables are different
    Public ReadOnly MaxVersion As String         'Max version in Case Version should be made toString 
    Public ReadOnly MinVersion As String         'Min version in Case Version should be made toString 
    Public ReadOnly FileName As String           'Ex "ShellObjects.dll" is Value to Put in
    ''' <summary>
    ''' Derived by GetTypeLibNumber: only a backslash followed by one final digit counts, so
    ''' "grid.ocx\3" gives "\3" and "grid.ocx" gives "".
    ''' </summary>
    Public ReadOnly TypeLibNumber As String      'TypeLib Id Number ie "\1, \2" (INets) "" if Nothing Parsed before "\"  (This is the TypeLibIds)
    Public ReadOnly Guid As String               'Guid
    Public ReadOnly Lcid As String               'Local Language Id  (mostly ignore 0) 1033=US, English
    ''' <summary>
    ''' Set only when the typelib turned out to be a native .NET assembly; it is the assembly name
    ''' with dots replaced by underscores.
    ''' </summary>
    Public ReadOnly FullNetName As String = ""

    'These are filled when the project is lodaded
    Public ReadOnly IsNativeNetAssembly As Boolean ' If the Referenced TypeLib is Native Dot Net

    'These are filled after the migration process running. Some are filled when referenced is used and needed somewhere
    Public ReferencedProject As VBProject               ' Project if its project referenced
    Public AssemblyFile As String               ' If VBLibrary will be set if project type = exe
    Public PIADisplayName As String = ""        ' Primary interop assembly name
    Public InteropAssembly As System.Reflection.Assembly
    Public Symbol As VBSymbol
    ''' <summary>
    ''' Filled by CreateSymbols; in the Project case these are the referenced project's own public
    ''' symbols, not new ones.
    ''' </summary>
    Public TypeSymbols As New VBSymbolCollection 'includes all classes, + public enums in VBLibraries only
    ''' <summary>
    ''' Collects members usable without qualification: enum members, standard-module members and
    ''' members of global classes or app objects.
    ''' </summary>
    Public PublicSymbols As New VBSymbolCollection 'as a value to avoid checks

    Public ProcessWeight As Single

    ''' <summary>
    ''' Guid and FileName stay Nothing here, so HasNetEquivalent returns True for references built
    ''' this way.
    ''' </summary>
    Public Sub New(prj As VBProject, libName As String)
        '---'--- Constructor of a VBLibrary type 
        Kind = ProjectReferenceKind.VBLibrary
        Project = prj
        Solution = prj.Solution
        Name = libName
        NamespaceName = TranslateHelpers.GetTypeLibraryNamespace(libName)
    End Sub

    ''' <summary>
    ''' NamespaceName is not set for project references; Name is copied from the referenced project.
    ''' </summary>
    Public Sub New(prj As VBProject, referencedProject As VBProject)
        '---'--- Constructor of a Project-Reference type 
        Kind = ProjectReferenceKind.Project
        Project = prj
        Solution = Project.Solution
        Me.ReferencedProject = referencedProject
        Me.Name = Me.ReferencedProject.Name
    End Sub

    ''' <summary>
    ''' On either early Return below, Kind stays Unknown and Name stays Nothing; the first Return
    ''' also happens before Project and Solution are assigned.
    ''' </summary>
    Public Sub New(prj As VBProject,
                                 guid As String, version As String, lcid As String,
                                 fileName As String, typeLibName As String)

        '---'--- Constructor of a typelib or ocx reference
        Dim typeLibFile As String = GetTypeLibFileName(fileName, guid, version, lcid, prj.FilePath, PIADisplayName, prj)
        If typeLibFile Is Nothing Then
            If VB6SpecialMethods.ConditionalBreak(1) Then
                Stop
            End If
            prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Unable to find the §0 type library", fileName)
            Return
        End If
        ' The resolved path can still carry a "\n" typelib suffix, which is split off into
        ' FileName and TypeLibNumber below.
        fileName = typeLibFile
        ' Fallback example: "C:\libs\Grid.ocx" gives "Grid".
        If typeLibName = "" Then
            typeLibName = Path.GetFileNameWithoutExtension(fileName)
        End If

        Me.Project = prj
        Me.Solution = prj.Solution
        Me.Guid = guid
        Me.Version = version
        Me.Lcid = lcid
        Me.FileName = DropTypelibNumber(fileName)
        Me.TypeLibNumber = GetTypeLibNumber(fileName)
        Me.TypeLibName = typeLibName
        ' Appending ".0" guarantees a second element: "2.1" gives Max "2" and Min "1", while "3"
        ' becomes "3.0" and gives "3" and "0".
        Dim versionParts As String() = (Me.Version + ".0").Split("."c)
        Me.MaxVersion = versionParts(0)
        Me.MinVersion = versionParts(1)

        Dim pia As String
        Try
            ' Also sets IsNativeNetAssembly through ByRef; it may clear PIADisplayName to "" when
            ' the named primary interop assembly cannot be loaded.
            InteropAssembly = CreateInteropAssembly(fileName, guid, version, lcid, Me.Project, PIADisplayName, IsNativeNetAssembly, False)
        Catch ex As Exception
            Me.Solution.LogException(ParserMessageCategory.TypeLibError, "Failed to created interop assembly for typelib '§0' (version=§1)", fileName, version)
            Return
        End Try
        ' A Nothing assembly leaves Name, NamespaceName and Kind unset.
        If InteropAssembly Is Nothing Then
            If VB6SpecialMethods.ConditionalBreak(1) Then
                Stop
            End If
        Else
            pia = InteropAssembly.GetName().Name
            Dim parts As String() = pia.Split("."c)
            ' Keeps the last dotted segment of the assembly name, e.g. "Interop.Grid" gives
            ' "Grid".
            Me.Name = parts(parts.Length - 1)
            Me.NamespaceName = TranslateHelpers.GetTypeLibraryNamespace(Me.Name)
            If IsNativeNetAssembly Then
                Me.FullNetName = pia.Replace(".", "_")
            End If
            ' FileName is set and ReferencedProject is Nothing here, so the outcome depends only
            ' on whether Name is a known type library.
            If Me.HasNetEquivalent Then
                Me.Kind = ProjectReferenceKind.VBLibrary
            Else
                Me.Kind = ProjectReferenceKind.TypeLib

                ' The dictionary is shared across all references; the first assembly registered
                ' under a name is kept.
                If Not TranslateHelpers.ReferencedCOMTypeLibs.ContainsKey(Name) Then
                    TranslateHelpers.ReferencedCOMTypeLibs.Add(Name, InteropAssembly.GetName())
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appended to the interop folder name when guid, version and lcid are all empty.
    ''' </summary>
    Friend Const BINARYCOMP_SUFFIX As String = " (REF)"

    ''' <summary>
    ''' Tries, in order: the registry path for guid and version; a rooted fileName; a "."-relative
    ''' path under the project; the system directory; its SysWOW64 counterpart; the project folder;
    ''' and finally the newest registered version of the same guid. Returns Nothing when all
    ''' attempts fail.
    ''' </summary>
    Public Shared Function GetTypeLibFileName(fileName As String, guid As String, version As String, lcid As String, projectPath As String, ByRef piaDisplayName As String, prj As VBProject) As String
        Dim os As String
        Dim result As String = Nothing

        ' Re-appended to candidates found on disk, because existence is always checked on the
        ' stripped name.
        Dim typeNum As String = GetTypeLibNumber(fileName)
        '--- Attempting to get the registry on type of oleSearch
        Dim key As String = OutputCode.FormatString("TypeLib\{§0}\§1", guid, version)
        Dim typeLibRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(key)
        '--- Version number may be in the format "1.0" with no leading "0"
        If typeLibRegKey Is Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(version, "^\d+\.\d+$") Then
            Dim versionParts As String() = version.Split("."c)
            Dim verMajor As Integer = CInt(versionParts(0))
            Dim verMinor As Integer = CInt(versionParts(1))
            key = OutputCode.FormatString("TypeLib\{§0}\§1.§2", guid, Hex(verMajor), Hex(verMinor))
            typeLibRegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(key)
        End If

        DebugHelpers.Trace(2, "GetTypeLibFileName: FILENAME={0}, GUID={1}, VERSION={2}, LCID={3}, PRJPATH={4}", fileName, guid, version, lcid, projectPath)

        If typeLibRegKey Is Nothing Then
            DebugHelpers.Trace(2, "  RegistryKey ""{0}"" not found", key)
        End If

        '---'--- If Registry key was found, get the interop assembly name and "win32" value
        If typeLibRegKey IsNot Nothing Then

            ' The PIA name is read only for non-OCX files, so OCX references always go through the
            ' later interop steps.
            If Path.GetExtension(fileName).ToLower() <> ".ocx" Then
                piaDisplayName = typeLibRegKey.GetValue("PrimaryInteropAssemblyName", "").ToString
            End If

            Dim regKey As Microsoft.Win32.RegistryKey = Nothing

            ' The lcid argument is not used; subkeys are probed in this fixed order, and within
            ' each one win32 is tried before win64. The loop stops at the first key that has a
            ' default value.
            For Each sub99 As String In {"0", "9", "1", "2", "3", "4", "5", "6", "7", "8"}
                regKey = typeLibRegKey.OpenSubKey(sub99 + "\win32")
                If regKey IsNot Nothing Then
                    If regKey.GetValue("") IsNot Nothing Then
                        Exit For
                    Else
                        regKey.Close()
                    End If
                End If

                regKey = typeLibRegKey.OpenSubKey(sub99 + "\win64")
                If regKey IsNot Nothing Then
                    If regKey.GetValue("") IsNot Nothing Then
                        Exit For
                    Else
                        regKey.Close()
                    End If
                End If

            Next sub99

            If regKey IsNot Nothing Then
                result = regKey.GetValue("").ToString()
                DebugHelpers.Trace(2, "  RegistryKey ""{0}\{1}"" found, containing value ""{2}""", key, regKey.Name, result)
                regKey.Close()
            Else
                DebugHelpers.Trace(2, "  Neither ""<n>\win32"" nor ""<n>\win64"" subkey has been found")
            End If

            typeLibRegKey.Close()

            '--- Returning the OLE server found in the registry
            If Not String.IsNullOrEmpty(result) Then
                ' Lower-casing lets the "\system32\" replacement below match regardless of the
                ' registry's casing.
                os = DropTypelibNumber(result).ToLower()
                If File.Exists(os) Then
                    DebugHelpers.Trace(2, "  Returning ""{0}"" (file exists)", result)
                    ' A direct hit returns the registry value as stored, with its own suffix if
                    ' any.
                    Return result
                End If
                ' Retries the 32-bit system folder, e.g. "c:\windows\system32\x.ocx" becomes
                ' "c:\windows\SysWOW64\x.ocx".
                os = os.Replace("\system32\", "\SysWOW64\")
                If File.Exists(os) Then
                    DebugHelpers.Trace(2, "  Returning ""{0}"" (file exists)", os + typeNum)
                    Return os + typeNum
                End If
            End If

        End If

        '--- If a path was specified, try that
        If Path.IsPathRooted(fileName) Then
            ' A rooted path that exists is returned unchanged, suffix included.
            os = DropTypelibNumber(fileName).ToLower()
            If File.Exists(os) Then
                Return fileName
            End If
            os = os.Replace("\system32\", "\SysWOW64\")
            If File.Exists(os) Then
                DebugHelpers.Trace(2, "  Returning ""{0}"" (file exists)", os + typeNum)
                Return os + typeNum
            End If
        ElseIf fileName IsNot Nothing AndAlso fileName.StartsWith(".") Then
            '--- If fileName starts with "." convert to relative path
            os = Path.Combine(projectPath, DropTypelibNumber(fileName).ToLower())
            ' For paths starting with ".", existence is tested on the lower-cased, stripped name,
            ' but the returned path keeps the original casing and suffix.
            If File.Exists(os) Then
                DebugHelpers.Trace(2, "  Returning ""{0}"" (file '{1}' exists)", Path.Combine(projectPath, fileName), os)
                Return Path.Combine(projectPath, fileName)
            End If
        End If

        '--- Attempting to get the specified OLE server in the system folder
        result = Path.Combine(System.Environment.SystemDirectory, DropTypelibNumber(fileName))

        ' The system-directory candidate combines that directory with the stripped fileName, so
        ' only the name part matters when fileName is relative.
        If File.Exists(result) Then
            Return result + typeNum
        End If

        os = result.ToLower().Replace("\system32\", "\SysWOW64\")
        If File.Exists(os) Then
            DebugHelpers.Trace(2, "  Returning ""{0}"" (file exists)", os + typeNum)
            Return os + typeNum
        End If

        '--- Attempting to get the specified OLE server in the project folder
        If Not String.IsNullOrEmpty(projectPath) Then
            os = ParseHelpers.CombinePath(projectPath, DropTypelibNumber(fileName))
            If File.Exists(os) Then
                DebugHelpers.Trace(2, "  Returning ""{0}"" (file exists)", os + typeNum)
                Return os + typeNum
            End If
        End If

        '--- Upgrade the version (if it is an OCX)
        If prj IsNot Nothing Then

            Dim typeLibRegKey2 As Microsoft.Win32.RegistryKey
            ' Opens the guid key itself so that every registered version can be listed as a
            ' subkey.
            typeLibRegKey2 = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(OutputCode.FormatString("TypeLib\{§0}", guid))

            If typeLibRegKey2 IsNot Nothing Then

                Dim versions As String() = typeLibRegKey2.GetSubKeyNames()
                typeLibRegKey2.Close()

                If versions IsNot Nothing AndAlso versions.Length > 0 Then
                    ' Chooses the highest version by numeric hex value rather than string order.
                    Dim latestVersion As String = versions(0)
                    For Each ver As String In versions
                        If VersionKeyValue(ver) > VersionKeyValue(latestVersion) Then
                            latestVersion = ver
                        End If
                    Next
                    DebugHelpers.Trace(2, "  Attempting to locate most recent OCX version...")
                    ' Passing Nothing for prj stops this step from running again, so the recursion
                    ' is at most one level deep.
                    Dim versionedFileName As String = GetTypeLibFileName(fileName, guid, latestVersion, lcid, projectPath, piaDisplayName, Nothing)
                    If versionedFileName IsNot Nothing Then
                        ' Logged whenever a file is found this way, even if latestVersion equals
                        ' the requested version.
                        prj.Solution.LogWarning(ParserMessageCategory.UpgradeOcx, "A different version of '§0' is used. (Original=§1, found=§2)", fileName, version, latestVersion)
                        DebugHelpers.Trace(2, "  Returning ""{0}"" (most recent OCX version)", versionedFileName)
                        Return versionedFileName
                    End If
                End If
            End If
        End If

        '--- Could not locate file
        DebugHelpers.Trace(2, "  Returning Nothing  (all attempts failed")
        Return Nothing

    End Function

    ''' <summary>
    ''' Packs major and minor into one comparable number: "1.a" gives 1*65536+10 = 65546, which
    ''' ranks below "2.0" at 131072. Unparsable parts count as 0.
    ''' </summary>
    Private Shared Function VersionKeyValue(ver As String) As Long
        ' Registry version keys are "major.minor" in hexadecimal.
        Dim parts As String() = ver.Split("."c)
        Dim major As Integer = 0
        Dim minor As Integer = 0
        Integer.TryParse(parts(0), System.Globalization.NumberStyles.HexNumber, Nothing, major)
        If parts.Length > 1 Then
            Integer.TryParse(parts(1), System.Globalization.NumberStyles.HexNumber, Nothing, minor)
        End If
        Return CLng(major) * 65536L + minor
    End Function

    Private Shared Function DropTypelibNumber(fileName As String) As String
        ' Only a single trailing digit after a backslash is removed: "grid.ocx\2" gives
        ' "grid.ocx", while "x.tlb\12" is unchanged.
        Return Text.RegularExpressions.Regex.Replace(fileName, "\\\d$", "")
    End Function

    Private Shared Function GetTypeLibNumber(fileName As String) As String
        Dim numberMatch As Match = Text.RegularExpressions.Regex.Match(fileName, "\\\d$")
        If numberMatch.Success Then
            Return numberMatch.Value
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Adjust references to typelibs which appear in the same solution
    ''' </summary>
    Public Sub AdjustTypelibReferences()
        ' Only COM typelib references can turn into project references.
        If Kind <> ProjectReferenceKind.TypeLib Then
            Return
        End If
        For Each prj As VBProject In Solution.Projects
            If prj IsNot Project AndAlso prj.Kind <> ProjectKind.Exe AndAlso
                prj.Kind <> ProjectKind.Exe AndAlso prj.OutputExeFile = FileName Then
                Kind = ProjectReferenceKind.Project
                ReferencedProject = prj
                Name = ReferencedProject.Name
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Create symbols for references of type $Object (classModule, form, mdi form, document or property page) and $User controls (usercontrol, propertypage)
    ''' Sets their modifiers to External and recursively the same modifiers to their child members.
    ''' Assigns a VBSymbol.Value a System.Type value in case of .NET classes or to System.Reflection.Assembly for VB6 and other classes
    ''' </summary>
    Public Sub CreateSymbols()
        Solution.LogInfo("Creating symbols for §0 library in project §1", Name, Project.Name)

        ' Must run first, because it can change Kind and Name, which pick the branch below and
        ' name the library symbol.
        AdjustTypelibReferences()

        'create symbol
        Symbol = New VBSymbol(Name, Nothing, Project.Symbol, SymbolKind.Library, SymbolScope.Local,
                              SymbolModifiers.None, Nothing)
        ' Lets code that resolves the library symbol get back to this reference.
        Symbol.Value = Me

        If Kind = ProjectReferenceKind.VBLibrary Then
            For Each ty As System.Type In TranslateHelpers.GetTypesInLibrary(Name)
                CreateAddTypeSymbol(ty)
            Next
            Solution.AdvanceProgress(Me, 0)

        ElseIf Kind = ProjectReferenceKind.TypeLib Then

            For Each ty As System.Type In Functions.GetAssemblyTypes(InteropAssembly, False)
                ' Each interop type is passed through ConvertTypeNameToNetType under this
                ' reference's namespace, so a mapped .NET type can replace the raw interop type.
                Dim xty As System.Type = Functions.ConvertTypeNameToNetType(NamespaceName + "." + ty.Name, ty, False)
                CreateAddTypeSymbol(xty)
            Next
            Solution.AdvanceProgress(Me, 0)

        ElseIf Kind = ProjectReferenceKind.Project Then

            For Each sym As VBSymbol In ReferencedProject.PublicTypes
                ' Modules are left out of TypeSymbols; their members reach PublicSymbols only
                ' through the global-class loop below.
                If sym.Scope = SymbolScope.Public AndAlso sym.Kind <> SymbolKind.Module Then
                    TypeSymbols.Add(sym)
                    If sym.Kind = SymbolKind.Enum Then
                        PublicSymbols.AddRange(sym.Symbols)
                    End If
                End If
            Next

            For Each item As VBProjectItem In ReferencedProject.ProjectItems
                If item.Symbol.IsGlobalClass() Then  'standard module or global class
                    For Each sym As VBSymbol In item.Symbol.Symbols
                        ' Enums and user types were already handled above, so only the remaining
                        ' public members of standard modules and global classes are added.
                        If sym.Scope = SymbolScope.Public AndAlso sym.Kind <> SymbolKind.Enum AndAlso sym.Kind <> SymbolKind.Type Then
                            'consts, variables, procs, external declares, events
                            PublicSymbols.Add(sym)
                        End If
                    Next
                End If
            Next

        End If
    End Sub

    Public Function HasNetEquivalent() As Boolean
        ' True for VB-library references (no FileName) and for project references; otherwise the
        ' answer depends on the known-library list.
        If FileName Is Nothing OrElse Me.ReferencedProject IsNot Nothing Then
            Return True
        End If
        If TranslateHelpers.IsKnownTypeLibrary(Name, False) Then
            Return True
        End If
        Return False
    End Function

    '--- Create an interop wrapper assembly (.dll) for the specified ActiveX typelib
    Public Shared Function CreateInteropAssembly(fileName As String, guid As String, version As String, lcid As String, prj As VBProject, ByRef piaDisplayName As String, Optional ByRef isNativeNetAssembly As Boolean = False, Optional ignorePragmas As Boolean = False) As System.Reflection.Assembly
        Dim result As New TypeLibInfo()
        Dim useDefaultKeyFile As Boolean = True
        ' The quoted file name ends with a space so that GetDefaultKeyFile's " /keyfile:" option
        ' can be appended directly.
        Dim tlbImpCommand As String = OutputCode.FormatString("""§0"" ", fileName)

        DebugHelpers.Trace(2, "CreateInteropAssembly: FILENAME={0}, GUID={1}, VERSION={2}, LCID={3}, PRJ={4}, PIA={5}", fileName, guid, version, lcid, prj.Name, piaDisplayName)

        Dim pragma As VBPragma = Nothing

        If ignorePragmas Then

        ElseIf TranslateHelpers.ImportTypeLibPragmas.TryGetValue(Path.GetFileName(fileName), pragma) OrElse
            TranslateHelpers.ImportTypeLibPragmas.TryGetValue(fileName, pragma) Then
            useDefaultKeyFile = False
            tlbImpCommand = pragma.Arguments(1)
            DebugHelpers.Trace(1, "Using ImportTypeLib pragma for file '{0}' (command={1})", fileName, tlbImpCommand)
        End If

        ' An "@path" command means an existing .NET assembly replaces the typelib. Unless its
        ' fourth argument parses as True, the assembly is also recorded as an alias under its full
        ' name.
        If pragma IsNot Nothing AndAlso tlbImpCommand.StartsWith("@") Then
            Dim netAssemblyPath = tlbImpCommand.Substring(1)
            Dim pia = AssemblyLoader.LoadFile(netAssemblyPath, False, True)
            If pia IsNot Nothing Then
                Dim netAssemblyName As String = pia.GetName().FullName
                Dim isReplaced As Boolean = CBool(pragma.Arguments(3))
                If Not isReplaced Then
                    If Not TranslateHelpers.AliasedTypeLibs.ContainsKey(netAssemblyName) Then
                        TranslateHelpers.AliasedTypeLibs.Add(netAssemblyName, pia)
                    End If
                End If
                TranslateHelpers.ParseAssembly(pia)
                DebugHelpers.Trace(2, "  Returning assembly ""{0}""", netAssemblyPath)
                Return pia
            End If
            prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Unable to replace type library '§0' with .NET assembly '§1'", fileName, netAssemblyPath)
            ' If the replacement cannot be loaded, the code falls back to a default import of the
            ' original file.
            useDefaultKeyFile = True
            tlbImpCommand = OutputCode.FormatString("""§0"" ", fileName)
        End If

        Dim alternateFileName As String = SpecialRulesManager.GetTypelibEquivalentAssemblyFilename(fileName, guid, version, lcid, prj)
        If Not String.IsNullOrEmpty(alternateFileName) Then
            Dim alternateAssembly = AssemblyLoader.LoadFile(alternateFileName, False, True)
            If alternateAssembly IsNot Nothing Then
                DebugHelpers.Trace(2, "  Applying SpecialRuleManager, returning ""{0}"" assembly", alternateFileName)
                Return alternateAssembly
            Else
                DebugHelpers.Trace(2, "  Applying SpecialRuleManager, failed to return ""{0}"" assembly", alternateFileName)
            End If
        End If

        ' piaDisplayName must not be Nothing here; callers pass "" when there is none.
        If piaDisplayName.Length > 0 Then
            Dim piaAssembly As System.Reflection.Assembly = AssemblyLoader.Load(piaDisplayName, False)
            If piaAssembly IsNot Nothing Then
                Dim pia As String = piaAssembly.GetName().Name
                ' The PIA is indexed only when no entry with its name exists yet, so repeated
                ' calls do not add duplicates.
                If TypeLibIndex.SearchByName(pia, Nothing) Is Nothing Then
                    result.IsPIA = True
                    result.Name = pia
                    result.AlternateName = SpecialRulesManager.GetTypeLibAlternateName(result.Name)
                    result.Guid = guid
                    result.Version = version
                    result.TypeLibFileName = DropTypelibNumber(fileName)
                    result.TypeLibNumber = GetTypeLibNumber(fileName)
                    TypeLibIndex.AddTypeLibInfo(result)
                End If
                DebugHelpers.Trace(2, "  Returning PIA ""{0}""", fileName)
                Return piaAssembly
            Else
                DebugHelpers.Trace(2, "  Failing to return PIA ""{0}""", fileName)
                piaDisplayName = ""
            End If
        End If

        Dim interopAssemblyFileName As String
        ' The cache is keyed by guid and version; an entry with no interop file name is not reused
        ' but is still removed below.
        Dim ti As TypeLibInfo = TypeLibIndex.SearchByGuid(guid, version)
        If ti IsNot Nothing AndAlso Not String.IsNullOrEmpty(ti.InteropFileName) Then
            interopAssemblyFileName = ti.GetInteropFileName()
            If ti.AssemblyIsUpToDate() Then
                ' An empty stored command marks a default-key import. It matches only when this
                ' call also uses the default key; any other difference counts as outdated.
                If ti.TlbImpCommand = "" AndAlso useDefaultKeyFile Then

                ElseIf ti.TlbImpCommand <> tlbImpCommand Then
                    GoTo cacheOutdated
                End If

                Dim assemblyResult As System.Reflection.Assembly = AssemblyLoader.LoadFile(interopAssemblyFileName, False, False)
                If assemblyResult IsNot Nothing Then
                    DebugHelpers.Trace(2, "  Entry found in typelib cache, returning ""{0}""",
                        interopAssemblyFileName)
                    isNativeNetAssembly = ti.IsNativeNetAssembly
                    Return assemblyResult
                End If
                DebugHelpers.Trace(2, "  Entry found in typelib cache, assembly ""{0}"" not found (removing from cache)",
                    interopAssemblyFileName)
            Else
cacheOutdated:
                DebugHelpers.Trace(2, "  Entry found in typelib cache, assembly ""{0}"" not up-to-date (removing from cache)",
                    interopAssemblyFileName)
            End If
        End If
        ' Any entry that was found but not returned (stale, missing assembly or command mismatch)
        ' is dropped before it is rebuilt.
        If ti IsNot Nothing Then
            TypeLibIndex.RemoveTypeLibInfo(ti)
        End If

        '--- Check TlbImp.exe tool is installed
        Dim tlbImpPath As String = TranslateHelpers.FindFrameworkUtility("TlbImp.exe", False)
        ' FindFrameworkUtility is expected to return "" rather than Nothing when the tool is
        ' missing.
        If tlbImpPath.Length = 0 OrElse Not File.Exists(tlbImpPath) Then
            prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Unable to find the TlbImp tool")
            If VB6SpecialMethods.ConditionalBreak(0) Then
                Stop
            End If
            Return Nothing
        End If

        '--- Verify that the OLE server is a valid .TLB file (otherwise TLBIMP will crash)
        If Not File.Exists(DropTypelibNumber(fileName)) Then
            prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Unable to find the §0 type library",
                    fileName)
            If VB6SpecialMethods.ConditionalBreak(0) Then
                Stop
            End If
            Return Nothing
        End If

        ' The key option is added only to the command that runs; the index stores "" for it, which
        ' the cache check at the top relies on.
        If useDefaultKeyFile Then
            '--- If we're using default strongname, add it to the command line
            tlbImpCommand &= GetDefaultKeyFile()
        End If

        prj.Solution.LogInfo("Converting type library §0", fileName)

        Dim assemblyFolder As String = TypeLibInfo.GetFolderName(DropTypelibNumber(fileName), version, guid)
        ' Separates imports that have no registry identity from versioned ones that share the same
        ' folder name.
        If guid = "" AndAlso version = "" AndAlso lcid = "" Then
            assemblyFolder += BINARYCOMP_SUFFIX
        End If

        '--- Check if assemblyFolder already exists; otherwise TlbImp can error out "TLBEXP0000 : An unexpected error has occurred"
        Try
            ' An existing folder is cleared before importing; if clearing fails, the failure is
            ' logged and TlbImp still runs.
            If Directory.Exists(assemblyFolder) Then
                If Not TranslateHelpers.DirectoryDelete(assemblyFolder, True, 3) Then
                    prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Unable to clean §0 directory", assemblyFolder)
                    GoTo runTlbImp
                End If

            Else
                Directory.CreateDirectory(assemblyFolder)
                DebugHelpers.Trace(3, "  Creating directory ""{0}""", assemblyFolder)
            End If
        Catch e As Exception
            ' An exception is fatal only when the folder still does not exist afterwards.
            If Not Directory.Exists(assemblyFolder) Then
                prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Unable to create §0 directory: §1", assemblyFolder, e.Message)
                If VB6SpecialMethods.ConditionalBreak(0) Then
                    Stop
                End If
                Return Nothing
            End If
        End Try

runTlbImp:
        '--- Switch to interops folder and run TLBIMP
        Dim currentDir As String = System.IO.Directory.GetCurrentDirectory()

        ' TlbImp writes its output to the current directory, so the folder is entered for the run
        ' and left again afterwards.
        System.IO.Directory.SetCurrentDirectory(assemblyFolder)

        Dim outText As String = Nothing
        Dim executionResult As Integer = ParseHelpers.RunExecutable(tlbImpPath, tlbImpCommand, outText)
        System.IO.Directory.SetCurrentDirectory(currentDir)

        '--- Successful conversion?
        Dim files As String() = Directory.GetFiles(assemblyFolder)
        Dim convertedFilePath As String = ""

        ' No output is accepted only for a .tlb source with a valid assembly beside it, e.g.
        ' "C:\libs\Tools.tlb" next to "C:\libs\Tools.dll"; that assembly is copied in and treated
        ' as native .NET.
        If files.Length = 0 Then
            Dim netAssemblyFileName As String = System.IO.Path.ChangeExtension(fileName, ".dll")
            If Path.GetExtension(fileName).ToLower() <> ".tlb" OrElse (Not File.Exists(netAssemblyFileName) OrElse Not AssemblyLoader.IsValidAssembly(netAssemblyFileName)) Then
                prj.Solution.LogException(ParserMessageCategory.TypeLibError, "Error while converting type library §0", fileName)
                If VB6SpecialMethods.ConditionalBreak(0) Then
                    Stop
                End If
                Return Nothing
            End If
            '--- the presence of a .tlb file means the assembly is a native .NET
            convertedFilePath = Path.Combine(assemblyFolder, Path.GetFileName(netAssemblyFileName))
            TranslateHelpers.FileCopy(netAssemblyFileName, convertedFilePath)
            isNativeNetAssembly = True
            DebugHelpers.Trace(2, "  File ""{0}"" is a .NET assembly and has been copied to ""{1}""", netAssemblyFileName, convertedFilePath)
        Else
            ' A single .dll is taken as is; with several files, the tool's "Type library imported
            ' to" message names the right one.
            If files.Length = 1 AndAlso Path.GetExtension(files(0)).ToLower() = ".dll" Then
                convertedFilePath = files(0)
            Else
                Dim m As Match = System.Text.RegularExpressions.Regex.Match(outText, "Type library imported to (?<name>\S+)", RegexOptions.IgnoreCase)
                If m.Success Then
                    convertedFilePath = ParseHelpers.CombinePath(assemblyFolder, m.Groups("name").Value)
                Else
                    If VB6SpecialMethods.ConditionalBreak(0) Then
                        Stop
                    End If
                    prj.Solution.LogWarning(ParserMessageCategory.TypeLibError, "Errors while converting type library §0", fileName)
                    Return Nothing
                End If
            End If
            DebugHelpers.Trace(2, "  TlbImp exitcode={0}, generated {1} files, file ""{2}"" has been selected",
                executionResult.ToString(), files.Length.ToString(), convertedFilePath)
            ' A nonzero exit code is only a warning, because a usable assembly was already
            ' identified.
            If executionResult <> 0 Then
                If VB6SpecialMethods.ConditionalBreak(0) Then
                    Stop
                End If
                prj.Solution.LogWarning(ParserMessageCategory.UpgradeOcx, "TlbImp returned exit code §0 when converting type library §1",
                    executionResult, fileName)
            End If
        End If

        Dim resultAssembly As System.Reflection.Assembly = AssemblyLoader.LoadFrom(convertedFilePath, False)
        If resultAssembly Is Nothing Then
            DebugHelpers.Trace(1, "  Failure to load assembly ""{0}""", convertedFilePath)
            Return Nothing
        End If

        result.Name = resultAssembly.GetName().Name
        result.AlternateName = SpecialRulesManager.GetTypeLibAlternateName(result.Name)
        result.Guid = guid
        result.Version = version
        result.TypeLibFileName = DropTypelibNumber(fileName)
        result.TypeLibNumber = GetTypeLibNumber(fileName)
        result.InteropFileName = Path.GetFileName(convertedFilePath)
        ' Stores "" for default-key imports so that later cache checks compare commands correctly.
        result.TlbImpCommand = Functions.IIF(useDefaultKeyFile, "", tlbImpCommand)
        result.IsNativeNetAssembly = isNativeNetAssembly
        result.TypeLibraryNamespace = TranslateHelpers.GetTypeLibraryNamespace(result.Name)
        TypeLibIndex.AddTypeLibInfo(result)
        DebugHelpers.Trace(3, "  Assembly ""{0}"" has been added to typelib cache. Name=""{1}"", Version=""{2}"" ", convertedFilePath, result.Name, result.Version)

        Return resultAssembly

    End Function

    ''' <summary>
    ''' Example: taken "grid.dll" with version "1.2" tries "grid_1_2.dll", then "grid_1_2_2.dll" up
    ''' to "_9999". If every name is taken, the last candidate is returned anyway.
    ''' </summary>
    Private Shared Function FindAvailableFileName(dirName As String, fileName As String, version As String) As String
        '--- Return it if does not exists already
        If Not File.Exists(fileName) Then
            Return fileName
        End If
        Dim ext As String = Path.GetExtension(fileName)
        Dim justName As String = Path.GetFileNameWithoutExtension(Path.GetFileName(fileName))
        '--- Try with replacing "." with "_" in version suffix
        version = version.Replace(".", "_")
        fileName = ParseHelpers.CombinePath(dirName, String.Format("{0}_{1}{2}", justName, version, ext))
        '--- Check if name available
        If Not File.Exists(fileName) Then
            Return fileName
        End If
        '--- Otherwise iterate until a non-existing name is found
        For ndx As Integer = 2 To 9999
            fileName = ParseHelpers.CombinePath(dirName, String.Format("{0}_{1}_{2}{3}", justName, version, ndx, ext))
            If Not File.Exists(fileName) Then
                Exit For
            End If
        Next
        Return fileName
    End Function

    Private Function CreateAddTypeSymbol(ty As System.Type) As VBSymbol
        Dim sym As VBSymbol = Nothing
        Dim modifiers As SymbolModifiers = SymbolModifiers.External
        Dim typeName As String = ty.Name

        ' For a nested name such as "Outer+Inner", only "Inner" is kept.
        If typeName.IndexOf("+"c) >= 0 Then
            'ex: <Reflection.ObfuscationAttribute> Public Enum Security_Permissions + SecurityPermissionFlag
            typeName = typeName.Split("+"c)(1)
        End If

        ' COM classes are skipped; their coclass interfaces, marked below with UseClassSuffix,
        ' stand in for them.
        If ty.IsClass AndAlso ty.IsCOMObject Then
            Return Nothing
        End If

        ty = Functions.ConvertTypeNameToNetType(ty.FullName, ty, False)

        Dim vb6Object As VB6ObjectAttribute = Functions.GetCustomAttribute(Of VB6ObjectAttribute)(ty)
        If vb6Object IsNot Nothing Then
            ' The name comes from the second dotted segment of the attribute's type name, e.g.
            ' "VB.Form" gives "Form"; a MappingType then replaces the type and its attribute.
            typeName = vb6Object.TypeName.Split("."c)(1)
            If vb6Object.MappingType IsNot Nothing Then
                ty = vb6Object.MappingType
                vb6Object = Functions.GetCustomAttribute(Of VB6ObjectAttribute)(ty)
            End If
        End If

        Dim coClass As System.Runtime.InteropServices.CoClassAttribute = Functions.GetCustomAttribute(Of System.Runtime.InteropServices.CoClassAttribute)(ty)
        ' A ComImport interface carrying CoClass is the usable face of a COM class.
        If coClass IsNot Nothing AndAlso Functions.GetCustomAttribute(Of System.Runtime.InteropServices.ComImportAttribute)(ty) IsNot Nothing Then
            modifiers = modifiers Or SymbolModifiers.UseClassSuffix
        End If

        If GetType(System.Delegate).IsAssignableFrom(ty) Then
            Return Nothing
        End If

        ' COM classes that only hold constants are exposed as enums, and their members become
        ' directly visible.
        If ty.IsEnum OrElse ParseHelpers.IsComClassWithConstants(ty) Then
            sym = New VBSymbol(typeName, Nothing, Me.Symbol, SymbolKind.Enum, SymbolScope.Public, modifiers, Nothing)
            sym.CreateChildSymbols(ty, Nothing, "")
            PublicSymbols.AddRange(sym.Symbols)

        ElseIf ty.IsDefined(GetType(Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute), False) Then
            sym = New VBSymbol(typeName, Nothing, Me.Symbol, SymbolKind.Module, SymbolScope.Public, modifiers, Nothing)
            sym.CreateChildSymbols(ty, Nothing, "")
            PublicSymbols.AddRange(sym.Symbols)

        ElseIf ty.IsClass Then
            sym = New VBSymbol(typeName, Nothing, Me.Symbol, SymbolKind.Type, SymbolScope.Public, modifiers, Nothing)
            sym.CreateChildSymbols(ty, Nothing, "")

        ElseIf ty.IsInterface Then
            ' An interface is skipped only when it is ComImport and its name starts with "_".
            If Functions.GetCustomAttribute(Of System.Runtime.InteropServices.ComImportAttribute)(ty) Is Nothing OrElse
                    Not ty.Name.StartsWith("_") Then
                sym = New VBSymbol(typeName, Nothing, Me.Symbol, SymbolKind.Type, SymbolScope.Public, modifiers, Nothing)
                sym.CreateChildSymbols(ty, Nothing, "")
            End If

        ElseIf ty.IsValueType Then
            sym = New VBSymbol(typeName, Nothing, Me.Symbol, SymbolKind.Structure, SymbolScope.Public, modifiers, Nothing)
            sym.CreateChildSymbols(ty, Nothing, "")
        End If

        If sym Is Nothing Then
            Return Nothing
        End If

        ' Only classes, interfaces and structures can be app objects; modules and enums already
        ' published their members.
        If sym.Kind <> SymbolKind.Module AndAlso sym.Kind <> SymbolKind.Enum Then

            Dim isAppObject = False
            Dim salias As System.Runtime.InteropServices.TypeLibTypeAttribute = Nothing
            Dim vb6Annotation As VB6AnnotationAttribute = Nothing
            ' FAppObject is checked on the type itself, then a GlobalClass annotation, then the
            ' coclass's flags.
            If Functions.TryGetCustomAttribute(Of System.Runtime.InteropServices.TypeLibTypeAttribute)(ty, salias) AndAlso
                    (salias.Value And System.Runtime.InteropServices.TypeLibTypeFlags.FAppObject) <> 0 Then
                isAppObject = True
            ElseIf Functions.TryGetCustomAttribute(Of VB6AnnotationAttribute)(ty, vb6Annotation) AndAlso vb6Annotation.GlobalClass Then
                isAppObject = True
            ElseIf coClass IsNot Nothing AndAlso Functions.TryGetCustomAttribute(Of System.Runtime.InteropServices.TypeLibTypeAttribute)(coClass.CoClass, salias) AndAlso
                    (salias.Value And System.Runtime.InteropServices.TypeLibTypeFlags.FAppObject) <> 0 Then
                isAppObject = True
            End If

            If isAppObject Then
                sym.SetModifiers(SymbolModifiers.GlobalClass)
                PublicSymbols.AddRange(sym.Symbols)
            End If

            ' An annotation asking for the class suffix also drops External from the symbol.
            If Not vb6Annotation Is Nothing AndAlso vb6Annotation.UseClassSuffix Then
                sym.SetModifiers(SymbolModifiers.UseClassSuffix)
                sym.ClearModifiers(SymbolModifiers.External)
            End If

        End If

        ' Stores the possibly remapped type, not the original interop type.
        sym.Value = ty
        TypeSymbols.Add(sym)

        Return sym
    End Function

    Public Shared Function GetDefaultKeyFile() As String
        '--- If we're using default strongname, add it to the command line
        Try
            ' The key file is looked for beside the running assembly; a missing or empty file, or
            ' any exception, yields "".
            Dim keyFilePath As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "TlbImp_AxImp.snk")
            If File.Exists(keyFilePath) AndAlso FileLen(keyFilePath) > 0 Then
                Return " /keyfile:" + TranslateHelpers.EmbedInQuotes(keyFilePath, False)
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

End Class
