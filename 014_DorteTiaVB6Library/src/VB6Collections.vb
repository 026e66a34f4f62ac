Imports System.Collections.ObjectModel

''' <summary>
''' Keys are stored in a Dictionary(Of Object, Object) whose comparer makes numeric keys of
''' different types equal and can ignore case for string keys; a Nothing key is stored under a
''' shared sentinel object.
''' </summary>
<VB6Object("Scripting.Dictionary", DefaultMember:="Item")> _
Public Class VB6Dictionary
    Implements IEnumerable

    ''' <summary>
    ''' Holds the normalized keys produced by GetKeyValue, never the raw keys passed by callers.
    ''' </summary>
    Private Dictionary As Dictionary(Of Object, Object)
    ''' <summary>
    ''' Shared with the inner Dictionary, so changing its CaseInsensitive flag changes how every
    ''' stored key is hashed and matched.
    ''' </summary>
    Private Comparer As DictionaryComparer
    Private m_CompareMode As Scripting.CompareMethod = Scripting.CompareMethod.BinaryCompare
    ''' <summary>
    ''' Sentinel that stands in for a Nothing key, because the inner Dictionary cannot hold a null
    ''' key; Keys turns it back into Nothing.
    ''' </summary>
    Private Shared NothingKey As Object = New Object

    Public Sub New()
        Comparer = New DictionaryComparer
        Me.Dictionary = New Dictionary(Of Object, Object)(Me.Comparer)
    End Sub

    ''' <summary>
    ''' Every public member calls this before using a key, so a Nothing key and a VB6Variant-wrapped
    ''' key reach the same entries as their plain forms.
    ''' </summary>
    Private Function GetKeyValue(ByVal key As Object) As Object
        If key Is Nothing Then
            key = NothingKey
        Else
            key = VB6VariantMethods.GetVB6VariantValue(key)
        End If
        Return key
    End Function

    ''' <summary>
    ''' A duplicate key is detected after normalization and raises error 457, so Add(1, ...)
    ''' followed by Add(1.0, ...) fails because both keys reach the comparer as numbers.
    ''' </summary>
    Public Sub Add(ByVal key As Object, ByVal value As Object)
        key = GetKeyValue(key)

        If Dictionary.ContainsKey(key) Then
            Err.Raise(457)
        End If

        ' A VB6Variant value is stored as a new VB6Variant built from it, and an array is stored
        ' as a shallow Clone, so later assignments to the caller's variable or to its array
        ' elements do not change the stored entry.
        If TypeOf value Is VB6Variant Then
            Dim newValue As New VB6Variant(value)
            value = newValue
        ElseIf TypeOf value Is Array Then
            value = DirectCast(value, ICloneable).Clone()
        Else
            value = VB6VariantMethods.GetVB6VariantValue(value)
        End If

        Dictionary.Add(key, value)
    End Sub

    Public Property CompareMode() As Scripting.CompareMethod
        Set(ByVal value As Scripting.CompareMethod)
            ' The mode can only change while the dictionary is empty: entries already hashed under
            ' one casing rule would no longer be found once GetHashCode begins lowering strings.
            If Me.Count > 0 Then VB6Errors.InvalidProcedureCall(Nothing)
            m_CompareMode = value
            ' Any mode other than BinaryCompare, including DatabaseCompare, turns on
            ' case-insensitive matching.
            Comparer.CaseInsensitive = Not (value = Scripting.CompareMethod.BinaryCompare)
        End Set
        Get
            Return m_CompareMode
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return Dictionary.Count
        End Get
    End Property

    Public Function Exists(ByVal key As Object) As Boolean
        key = GetKeyValue(key)
        Return Dictionary.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Reading a missing key creates it with an empty string value, so a read also makes Exists
    ''' return True for that key afterwards.
    ''' </summary>
    Default Public Property Item(ByVal key As Object) As Object
        Get
            key = GetKeyValue(key)
            If Not Exists(key) Then
                Add(key, "")
            End If
            Return Dictionary(key)
        End Get
        Set(ByVal value As Object)
            ' A new key goes through Add and gets its wrapping or cloning, but an existing entry
            ' is overwritten with value exactly as given.
            key = GetKeyValue(key)
            If Not Exists(key) Then
                Add(key, value)
            Else
                Dictionary(key) = value
            End If
        End Set
    End Property

    Public WriteOnly Property Key(ByVal oldKey As Object) As Object
        Set(ByVal value As Object)
            oldKey = GetKeyValue(oldKey)

            If Not Exists(oldKey) Then
                Err.Raise(32811)
            End If

            ' Exists was already checked above, so this read never takes the getter's add-on-miss
            ' path.
            Dim itemvalue As Object = Item(oldKey)

            ' The old entry goes first so that renaming a key to an equal key, such as the
            ' same text in other casing under TextCompare, does not collide with itself. If
            ' the new key matches a different entry, error 457 is raised before anything is
            ' removed.
            value = GetKeyValue(value)
            ' Comparer.Equals is called with both keys already normalized, so renaming "abc" to
            ' "ABC" under TextCompare passes this check and the entry ends up under the new
            ' spelling.
            If Dictionary.ContainsKey(value) AndAlso Not Comparer.Equals(value, oldKey) Then Err.Raise(457)

            ' Removal comes before the Add below so that a key which compares equal to the old one
            ' can be stored again.
            Dictionary.Remove(oldKey)

            Dictionary.Add(value, itemvalue)
        End Set
    End Property

    ''' <summary>
    ''' With Count = 0 the bound is -1, which gives an empty array rather than an error; values come
    ''' back in the inner Dictionary's enumeration order.
    ''' </summary>
    Public Function Items() As Object()
        Dim result(Count - 1) As Object
        Dictionary.Values.CopyTo(result, 0)
        Return result
    End Function

    Public Function Keys() As Object()
        Dim result(Count - 1) As Object
        Dictionary.Keys.CopyTo(result, 0)
        ' Keys are unique, so at most one slot can hold the sentinel, and a single IndexOf is
        ' enough to restore the Nothing key.
        Dim index As Integer = Array.IndexOf(result, NothingKey)
        If index >= 0 Then
            result(index) = Nothing
        End If
        Return result
    End Function

    ''' <summary>
    ''' Unlike the Item getter, a missing key here is an error (32811) rather than a new entry.
    ''' </summary>
    Public Sub Remove(ByVal key As Object)
        key = GetKeyValue(key)
        If Not Dictionary.ContainsKey(key) Then
            Err.Raise(32811, , "Method 'Remove' of object 'IDictionary' failed.")
        End If
        Dictionary.Remove(key)
    End Sub

    Public Sub RemoveAll()
        Dictionary.Clear()
    End Sub

    ''' <summary>
    ''' Return the enumerator of this Dictionary object (which is the enumerator of Keys collection)
    ''' </summary>
    ''' <returns>IEnumerator object</returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumeration runs over a fresh array of keys rather than over the live Dictionary, so a
        ' For Each loop may add or remove entries while it runs.
        Return Keys.GetEnumerator
    End Function

    ''' <summary>
    ''' The custom comparer used in the dictionary
    ''' </summary>
    Private Class DictionaryComparer
        Implements IEqualityComparer(Of Object)

        ''' <summary>
        ''' Set only through CompareMode, which keeps it in step with m_CompareMode.
        ''' </summary>
        Public CaseInsensitive As Boolean

        ''' <summary>
        ''' Numbers match only numbers and compare by their Double value, so Integer 1, Long 1 and
        ''' Double 1.0 are one key while the string "1" is another; Boolean counts as a number, so
        ''' True equals -1.
        ''' </summary>
        Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            If KeyIsNumeric(x) Then 'numeric values can only be equal to numeric values
                If Not KeyIsNumeric(y) Then Return False
                Return CDbl(x) = CDbl(y)
            Else
                If KeyIsNumeric(y) Then 'non-numeric values can only be equal to non-numeric values
                    Return False
                End If
            End If
            If TypeOf x Is String AndAlso TypeOf y Is String Then
                ' Strings compare with or without case according to CaseInsensitive; other pairs
                ' fall back to Object.Equals, which for the Nothing sentinel means reference
                ' identity.
                Return String.Compare(x.ToString(), y.ToString(), Me.CaseInsensitive) = 0
            Else
                Return Object.Equals(x, y)
            End If
        End Function

        ''' <summary>
        ''' Hashing has to agree with Equals: numbers hash by their Double value, and
        ''' case-insensitive strings hash in lower case, so "Key" and "KEY" land in the same bucket.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            If KeyIsNumeric(obj) Then
                Return CDbl(obj).GetHashCode
            ElseIf TypeOf obj Is String AndAlso Me.CaseInsensitive Then
                Return obj.ToString.ToLower.GetHashCode
            Else
                Return obj.ToString.GetHashCode
            End If
        End Function

        ''' <summary>
        ''' Only these eight primitive types count as numeric; any other type, including a numeric
        ''' value inside a string, takes the non-numeric path in Equals and GetHashCode.
        ''' </summary>
        Private Function KeyIsNumeric(ByVal key As Object) As Boolean
            If TypeOf key Is Short Then Return True
            If TypeOf key Is Integer Then Return True
            If TypeOf key Is Long Then Return True
            If TypeOf key Is Byte Then Return True
            If TypeOf key Is Boolean Then Return True
            If TypeOf key Is Single Then Return True
            If TypeOf key Is Double Then Return True
            If TypeOf key Is Decimal Then Return True
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The conversion operators let instances pass to and from VB6Variant through ConvertToType and
    ''' ConvertFromType; the other classes below carry the same pair.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Dictionary
        Return VB6Variant.ConvertToType(Of VB6Dictionary)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Dictionary) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Dictionary)(obj)
    End Operator

End Class

''' <summary>
''' Represent an optimized Dictionary collection in which values can be only VB6Variant
''' </summary>
Public Class VB6DictionaryVariant
    Inherits VB6Dictionary

    ''' <summary>
    ''' This overload stores the VB6Variant as it is, and the base Add then wraps it in a new
    ''' VB6Variant.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As Object, ByVal value As VB6Variant)
        MyBase.Add(key, CObj(value))
    End Sub

    ''' <summary>
    ''' Any other value is converted with CVar6 first, so every stored value arrives at the base Add
    ''' as a VB6Variant.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As Object, ByVal value As Object)
        MyBase.Add(key, VB6VariantMethods.CVar6(value))
    End Sub

    ''' <summary>
    ''' Shadows the base Item, so this typed indexer is used only when the object is referenced as
    ''' VB6DictionaryVariant.
    ''' </summary>
    Default Public Shadows Property Item(ByVal key As Object) As VB6Variant
        Get
            ' The base getter still adds a missing key with an empty string, and CVar6 turns that
            ' string into a VB6Variant for the caller.
            Return VB6VariantMethods.CVar6(MyBase.Item(key))
        End Get
        Set(ByVal value As VB6Variant)
            MyBase.Item(key) = value
        End Set
    End Property

End Class


''' <summary>
''' Keeps the Scripting.Encoder object shape so that code using it compiles, with no working encoder
''' behind it.
''' </summary>
<VB6Object("Scripting.Encoder", DefaultMember:="Item")> _
Public Class VB6ScriptEncoder

    <VB6Annotation(WarningID:=VB6WarningID.Encoder_EncodeScriptFile)> _
    <Obsolete("The EncodeScriptFile method isn't supported and always throw an exception.")> _
    Public Function EncodeScriptFile(ByVal szExt As String, ByVal bstrStreamIn As String, ByVal cFlags As Integer, ByVal bstrDefaultLang As String) As String
        ' The Return below only satisfies the function signature; the method does no encoding.
        VB6Errors.UnsupportedMember(Me, "The EncodeScriptFile method isn't supported and always throw an exception.")
        Return Nothing
    End Function

End Class


''' <summary>
''' Most members are thin wrappers over System.IO or My.Computer.FileSystem; wildcard specs are
''' resolved here by listing the top level of one folder.
''' </summary>
<VB6Object("Scripting.FileSystemObject")> _
Public Class VB6FileSystemObject

    ''' <summary>
    ''' Created on the first read of Drives and cached for the life of this object.
    ''' </summary>
    Private m_Drives As VB6Drives = Nothing

    Public Function BuildPath(ByVal path As String, ByVal name As String) As String
        ' The leading separator is removed because Path.Combine returns the second argument
        ' unchanged when it is rooted; BuildPath("C:\a", "\b") thus gives "C:\a\b" instead of
        ' "\b".
        If name.StartsWith(System.IO.Path.DirectorySeparatorChar) Then
            name = name.Substring(1)
        End If
        Return System.IO.Path.Combine(path, name)
    End Function

    Public Sub CopyFile(ByVal source As String, ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim path As String = "", fileName As String = ""

        ' When the spec has wildcards, path and fileName are filled in and then used as the folder
        ' to search and the match pattern, e.g. "C:\in\*.txt".
        If FsoHelpers.ContainsWildcards(source, path, fileName) Then 'file spec contains wildchards
            Dim files As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, fileName)
            'this exception is not raised by VB6 
            If files.Count > 0 Then
                For Each sourceFileName As String In files
                    ' With wildcards, destination is always treated as a folder, and each match
                    ' keeps its own file name there.
                    System.IO.File.Copy(sourceFileName, System.IO.Path.Combine(destination, System.IO.Path.GetFileName(sourceFileName)), overWriteFiles)
                Next
            Else 'raise File not found error
                Err.Raise(53)
            End If
        Else
            ' Without wildcards, a destination that is an existing folder gets the source file
            ' name appended, so CopyFile("a.txt", "C:\out") writes "C:\out\a.txt".
            If FsoHelpers.IsFolder(destination) Then
                destination = System.IO.Path.Combine(destination, System.IO.Path.GetFileName(source))
            End If
            System.IO.File.Copy(source, destination, overWriteFiles)
        End If
    End Sub

    Public Sub CopyFolder(ByVal source As String, ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        Dim path As String = "", fileName As String = ""

        If FsoHelpers.ContainsWildcards(source, path, fileName) Then
            Dim subFolders As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(path, FileIO.SearchOption.SearchTopLevelOnly, fileName)
            'this exception is not raised by VB6 
            If subFolders.Count > 0 Then
                For Each subFolder As String In subFolders
                    ' sourcePath is seeded with the root only to have a value to pass in; just
                    ' subFolderName, the last segment, is used to build the target.
                    Dim sourcePath As String = System.IO.Path.GetPathRoot(subFolder), subFolderName As String = ""
                    FsoHelpers.ExtractPathAndFileName(subFolder, sourcePath, subFolderName)
                    My.Computer.FileSystem.CopyDirectory(subFolder, System.IO.Path.Combine(destination, subFolderName), overWriteFiles)
                Next
            Else 'raise Path not found error
                Err.Raise(76)
            End If
        Else
            My.Computer.FileSystem.CopyDirectory(source, destination, overWriteFiles)
        End If
    End Sub

    ''' <summary>
    ''' An existing folder raises error 58 instead of being returned, so a second call with the same
    ''' path fails.
    ''' </summary>
    Public Function CreateFolder(ByVal path As String) As VB6Folder
        If System.IO.Directory.Exists(path) Then Err.Raise(58)
        System.IO.Directory.CreateDirectory(path)
        Return New VB6Folder(path)
    End Function

    ''' <summary>
    ''' The returned stream is already open on fileName; overwrite and unicode are passed straight
    ''' to VB6TextStream.CreateTextFile.
    ''' </summary>
    Public Function CreateTextFile(ByVal fileName As String, Optional ByVal overwrite As Boolean = True, Optional ByVal unicode As Boolean = False) As VB6TextStream
        Dim retval As New VB6TextStream
        retval.CreateTextFile(fileName, overwrite, unicode)
        Return retval
    End Function

    Public Sub DeleteFile(ByVal fileSpec As String, Optional ByVal force As Boolean = False)
        Dim path As String = "", fileName As String = ""

        ' Each match is deleted through FsoHelpers.DeleteFile with the same force flag.
        If FsoHelpers.ContainsWildcards(fileSpec, path, fileName) Then
            Dim subFiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, fileName)
            If subFiles.Count > 0 Then
                For Each file As String In subFiles
                    Call FsoHelpers.DeleteFile(file, force)
                Next
            Else 'raise file not found error
                Err.Raise(53)
            End If
        Else
            Call FsoHelpers.DeleteFile(fileSpec, force)
        End If
    End Sub

    Public Sub DeleteFolder(ByVal fileSpec As String, Optional ByVal force As Boolean = False)
        Dim path As String = "", subFolderName As String = ""

        If FsoHelpers.ContainsWildcards(fileSpec, path, subFolderName) Then
            Dim subFolders As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(path, FileIO.SearchOption.SearchTopLevelOnly, subFolderName)
            ' A wildcard that matches no folder does nothing and raises no error, unlike
            ' DeleteFile, which raises 53.
            If subFolders.Count > 0 Then
                For Each subFolder As String In subFolders
                    Call FsoHelpers.DeleteFolder(subFolder, force)
                Next
            End If
        Else
            Call FsoHelpers.DeleteFolder(fileSpec, force)
        End If
    End Sub

    Public Function DriveExists(ByVal driveSpec As String) As Boolean
        ' Short specs are padded to root form before comparison: "c" and "c:" both become "C:\",
        ' and longer specs are compared as given after upper-casing.
        Dim driveName As String = driveSpec.ToUpper

        If driveName.Length = 1 Then
            driveName &= ":\"
        ElseIf driveName.Length = 2 Then
            driveName &= "\"
        End If

        Return Array.IndexOf(Environment.GetLogicalDrives(), driveName) > -1
    End Function

    Public ReadOnly Property Drives() As VB6Drives
        Get
            ' Lazy creation means a VB6FileSystemObject that never reads Drives never builds a
            ' VB6Drives object.
            If m_Drives Is Nothing Then
                m_Drives = New VB6Drives
            End If
            Return m_Drives
        End Get
    End Property

    Public Function FileExists(ByVal fileSpec As String) As Boolean
        Return System.IO.File.Exists(VB6Support.FixNullString0(fileSpec))
    End Function

    Public Function FolderExists(ByVal folderSpec As String) As Boolean
        Return System.IO.Directory.Exists(folderSpec)
    End Function

    Public Function GetAbsolutePathName(ByVal path As String) As String
        Return My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.CurrentDirectory, path)
    End Function

    Public Function GetBaseName(ByVal path As String) As String
        Return System.IO.Path.GetFileNameWithoutExtension(path)
    End Function

    Public Function GetDrive(ByVal driveSpec As String) As VB6Drive
        Return New VB6Drive(driveSpec)
    End Function

    Public Function GetDriveName(ByVal path As String) As String
        ' Only a drive-letter prefix counts: "c:\x" gives "C:", while "\\server\share" or "ab"
        ' give an empty string.
        If path.Length >= 2 Then
            Dim driveName As String = path.Substring(0, 2)
            Return Functions.IIF(Of String)(driveName.EndsWith(":"), driveName.ToUpper, "")
        Else
            Return ""
        End If
    End Function

    Public Function GetExtensionName(ByVal path As String) As String
        ' GetExtension returns the extension with its dot, e.g. ".txt", and the dot is dropped
        ' here; a path with no extension gives "".
        Dim extension As String = System.IO.Path.GetExtension(path)
        If extension = "" Then Return ""
        Return extension.Substring(1)
    End Function

    Public Function GetFile(ByVal filePath As String) As VB6File
        Return New VB6File(filePath)
    End Function

    Public Function GetFileName(ByVal path As String) As String
        Return System.IO.Path.GetFileName(path)
    End Function

    Public Function GetFileVersion(ByVal fileName As String) As String
        If System.IO.File.Exists(fileName) Then
            Dim vi As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(fileName)
            ' A file with no version resource reports all four parts as zero, and that case is
            ' returned as an empty string, the same as for a missing file.
            Dim retval As String = String.Format("{0}.{1}.{2}.{3}", vi.FileMajorPart, vi.FileMinorPart, vi.FileBuildPart.ToString, vi.FilePrivatePart.ToString)
            Return Functions.IIF(Of String)(retval = "0.0.0.0", "", retval)
        End If
        Return ""
    End Function

    Public Function GetFolder(ByVal folderPath As String) As VB6Folder
        Return New VB6Folder(folderPath)
    End Function

    Public Function GetParentFolderName(ByVal path As String) As String
        Return My.Computer.FileSystem.GetParentPath(path)
    End Function

    Public Function GetSpecialFolder(ByVal SpecialFolder As Scripting.SpecialFolderConst) As VB6Folder
        Dim path As String = ""

        Select Case SpecialFolder
            Case Scripting.SpecialFolderConst.SystemFolder
                path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
            Case Scripting.SpecialFolderConst.TemporaryFolder
                path = My.Computer.FileSystem.SpecialDirectories.Temp
            Case Scripting.SpecialFolderConst.WindowsFolder
                ' The Windows folder is taken as the parent of the system folder.
                path = My.Computer.FileSystem.GetParentPath(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System))
        End Select

        Return New VB6Folder(path)
    End Function

    <Obsolete("GetStandardStream method isn't supported. This replacement property always returns Nothing. Use the System.Console class if you're authoring a console application.")> _
    <VB6Annotation(WarningID:=VB6WarningID.FileSystemObject_GetStandardStream)> _
        Public Function GetStandardStream(ByVal standardStreamType As Scripting.StandardStreamTypes, Optional ByVal unicode As Boolean = False) As VB6TextStream
        ' Always returns Nothing, whatever stream type is asked for.
        Return Nothing
    End Function

    Public Function GetTempName() As String
        ' GetTempFileName creates an empty file in the temp folder. Only its name is returned,
        ' and the file is deleted again.
        Dim tempFile As String = System.IO.Path.GetTempFileName
        System.IO.File.Delete(tempFile)
        Return System.IO.Path.GetFileName(tempFile)
    End Function

    Public Sub MoveFile(ByVal source As String, ByVal destination As String)
        Dim path As String = "", fileName As String = ""

        ' The same wildcard rules as CopyFile apply: matches come from the top level of one folder
        ' and keep their names under destination.
        If FsoHelpers.ContainsWildcards(source, path, fileName) Then 'file spec contains wildcards
            Dim files As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchTopLevelOnly, fileName)
            'this exception is not raised by VB6 
            If files.Count > 0 Then
                For Each sourceFileName As String In files
                    System.IO.File.Move(sourceFileName, System.IO.Path.Combine(destination, System.IO.Path.GetFileName(sourceFileName)))
                Next
            Else 'raise File not found error
                Err.Raise(53)
            End If
        Else
            ' When destination is an existing folder, the file moves into it instead of replacing
            ' it.
            If FsoHelpers.IsFolder(destination) Then
                destination = System.IO.Path.Combine(destination, System.IO.Path.GetFileName(source))
            End If
            System.IO.File.Move(source, destination)
        End If
    End Sub

    Public Sub MoveFolder(ByVal source As String, ByVal destination As String)
        Dim path As String = "", fileName As String = ""

        If FsoHelpers.ContainsWildcards(source, path, fileName) Then
            Dim subFolders As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(path, FileIO.SearchOption.SearchTopLevelOnly, fileName)
            'this exception is not raised by VB6 
            If subFolders.Count > 0 Then
                For Each subFolderName As String In subFolders
                    ' As in CopyFolder, only the extracted last segment subFolder is used to name
                    ' the target under destination.
                    Dim sourcePath As String = System.IO.Path.GetPathRoot(subFolderName), subFolder As String = ""
                    FsoHelpers.ExtractPathAndFileName(subFolderName, sourcePath, subFolder)
                    My.Computer.FileSystem.MoveDirectory(subFolderName, System.IO.Path.Combine(destination, subFolder))
                Next
            Else 'raise Path not found error
                Err.Raise(76)
            End If
        Else
            ' An existing destination folder receives the source folder beneath it under the
            ' source's own name, which VB6Folder.Move mirrors when it works out its new path.
            If System.IO.Directory.Exists(destination) Then
                destination = System.IO.Path.Combine(destination, New System.IO.DirectoryInfo(source).Name)
            End If
            My.Computer.FileSystem.MoveDirectory(source, destination)
        End If
    End Sub

    ''' <summary>
    ''' The stream is opened before it is returned, with mode, create flag and format passed through
    ''' unchanged.
    ''' </summary>
    Public Function OpenTextFile(ByVal fileName As String, Optional ByVal ioMode As Scripting.IOMode = Scripting.IOMode.ForReading, Optional ByVal create As Boolean = False, Optional ByVal format As Scripting.Tristate = Scripting.Tristate.TristateFalse) As VB6TextStream
        Dim retval As New VB6TextStream
        retval.OpenTextFile(fileName, ioMode, create, format)
        Return retval
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FileSystemObject
        Return VB6Variant.ConvertToType(Of VB6FileSystemObject)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6FileSystemObject) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6FileSystemObject)(obj)
    End Operator

End Class


''' <summary>
''' Represents the Folders collection
''' </summary>
<VB6Object("Scripting.Folders", DefaultMember:="Item")> _
Public Class VB6Folders
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6Folder)

    ''' <summary>
    ''' Parent folder that Add combines new folder names with.
    ''' </summary>
    Private FolderPath As String

    ''' <summary>
    ''' Takes a snapshot of the immediate subfolders when it is built; each is keyed by its last
    ''' path segment and is not refreshed afterwards.
    ''' </summary>
    Friend Sub New(ByVal path As String)

        Me.FolderPath = path

        Dim subFolderKey As String
        For Each subFolderPath As String In System.IO.Directory.GetDirectories(path)
            subFolderKey = System.IO.Path.GetFileName(subFolderPath)
            Add(subFolderKey, New VB6Folder(subFolderPath))
        Next

    End Sub

    ''' <summary>
    ''' The new folder is created on disk, but it is not inserted into this collection; an existing
    ''' name raises error 58.
    ''' </summary>
    Public Overloads Function Add(ByVal folderName As String) As VB6Folder
        Dim Path As String = System.IO.Path.Combine(FolderPath, folderName)
        If System.IO.Directory.Exists(Path) Then Err.Raise(58)
        System.IO.Directory.CreateDirectory(Path)
        Return New VB6Folder(Path)
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Folders
        Return VB6Variant.ConvertToType(Of VB6Folders)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Folders) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Folders)(obj)
    End Operator
End Class

<VB6Object("Scripting.Folder", DefaultMember:="Path")> _
Public Class VB6Folder

    ''' <summary>
    ''' Set to Nothing by Delete, after which every member raises error 76 through
    ''' EnsureFolderIsValid.
    ''' </summary>
    Private m_FolderInfo As System.IO.DirectoryInfo = Nothing

    Friend Sub New(ByVal path As String)
        m_FolderInfo = New System.IO.DirectoryInfo(path)
    End Sub

    ''' <summary>
    ''' Checks only that this object has not been deleted through Delete; it does not check that the
    ''' folder still exists on disk.
    ''' </summary>
    Private Sub EnsureFolderIsValid()
        If m_FolderInfo Is Nothing Then
            Err.Raise(76)
        End If
    End Sub

    Public Property Attributes() As Scripting.FileAttribute
        Get
            EnsureFolderIsValid()
            Return FsoHelpers.FromNetFileAttributes(m_FolderInfo.Attributes)
        End Get
        Set(ByVal value As Scripting.FileAttribute)
            EnsureFolderIsValid()
            m_FolderInfo.Attributes = FsoHelpers.ToNetFileAttributes(value)
        End Set
    End Property

    Public Sub Copy(ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
        EnsureFolderIsValid()
        Dim fso As New VB6FileSystemObject
        ' The folder's own full path is the source, so it goes through CopyFolder's branch for a
        ' spec without wildcards.
        fso.CopyFolder(Path, destination, overWriteFiles)
    End Sub

    Public Function CreateTextFile(ByVal fileName As String, Optional ByVal overwrite As Boolean = True, Optional ByVal unicode As Boolean = False) As VB6TextStream
        EnsureFolderIsValid()
        Dim retval As New VB6TextStream
        retval.CreateTextFile(fileName, overwrite, unicode)
        Return retval
    End Function

    Public ReadOnly Property DateCreated() As Date
        Get
            EnsureFolderIsValid()
            Return m_FolderInfo.CreationTime
        End Get
    End Property

    Public ReadOnly Property DateLastAccessed() As Date
        Get
            EnsureFolderIsValid()
            Return m_FolderInfo.LastAccessTime
        End Get
    End Property

    Public ReadOnly Property DateLastModified() As Date
        Get
            EnsureFolderIsValid()
            Return m_FolderInfo.LastWriteTime
        End Get
    End Property

    Public Sub Delete(Optional ByVal force As Boolean = False)
        EnsureFolderIsValid()
        Dim fso As New VB6FileSystemObject
        fso.DeleteFolder(m_FolderInfo.FullName, force)
        ' The reference is cleared so that later use of this object raises error 76 rather than
        ' working on a path that no longer exists.
        m_FolderInfo = Nothing
    End Sub

    Public ReadOnly Property Drive() As VB6Drive
        Get
            EnsureFolderIsValid()
            ' Builds a VB6Drive from the root name of this folder, for example "C:\".
            Return New VB6Drive(m_FolderInfo.Root.Name)
        End Get
    End Property

    Public ReadOnly Property Files() As VB6Files
        Get
            EnsureFolderIsValid()
            Return New VB6Files(Path)
        End Get
    End Property

    Public ReadOnly Property IsRootFolder() As Boolean
        Get
            EnsureFolderIsValid()
            ' A DirectoryInfo with no parent is a drive root, e.g. "C:\".
            Return m_FolderInfo.Parent Is Nothing
        End Get
    End Property

    Public Sub Move(ByVal destination As String)
        EnsureFolderIsValid()
        Dim fso As New VB6FileSystemObject
        Dim target As String = destination
        ' The target is worked out before the move, because afterwards destination always exists
        ' and would wrongly get the name appended: Move("D:\new") with no D:\new gives target
        ' "D:\new", not "D:\new\name".
        If System.IO.Directory.Exists(destination) Then target = System.IO.Path.Combine(destination, m_FolderInfo.Name)
        fso.MoveFolder(m_FolderInfo.FullName, destination)
        ' Pointing at the new location keeps Path, Name and the other members valid after the
        ' move.
        m_FolderInfo = New System.IO.DirectoryInfo(target)
    End Sub

    Public ReadOnly Property Name() As String
        Get
            EnsureFolderIsValid()
            Return m_FolderInfo.Name
        End Get
    End Property

    Public ReadOnly Property ParentFolder() As VB6Folder
        Get
            EnsureFolderIsValid()
            If m_FolderInfo.Parent Is Nothing Then Return Nothing
            Return New VB6Folder(m_FolderInfo.Parent.FullName)
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            EnsureFolderIsValid()
            Return m_FolderInfo.FullName
        End Get
    End Property

    Public ReadOnly Property ShortName() As String
        Get
            EnsureFolderIsValid()
            Dim drive As String = "", fileName As String = ""
            ' The folder's short path is split, and only its last segment is returned; drive
            ' receives the leading part, which is not used.
            FsoHelpers.ExtractPathAndFileName(ShortPath, drive, fileName)
            Return fileName
        End Get
    End Property

    Public ReadOnly Property ShortPath() As String
        Get
            EnsureFolderIsValid()
            Return APIWrappers.GetShortFileName(m_FolderInfo.FullName)
        End Get
    End Property

    Public ReadOnly Property Size() As Long
        Get
            EnsureFolderIsValid()
            ' Computed through FsoHelpers.GetFolderSize on each read, with no caching.
            Return FsoHelpers.GetFolderSize(m_FolderInfo.FullName)
        End Get
    End Property

    Public ReadOnly Property SubFolders() As VB6Folders
        Get
            EnsureFolderIsValid()
            ' A fresh VB6Folders is built on each read, so it reflects the subfolders on disk at
            ' that moment.
            Return New VB6Folders(m_FolderInfo.FullName)
        End Get
    End Property

    Public ReadOnly Property Type() As String
        Get
            EnsureFolderIsValid()
            ' Roots report the kind of drive, and every other folder reports "File Folder".
            If IsRootFolder Then
                Dim drive As New VB6Drive(Path)
                Select Case drive.DriveType
                    Case Scripting.DriveTypeConst.CDRom
                        Return "CD Drive"
                    Case Scripting.DriveTypeConst.Removable
                        Return "Removable Disk"
                    Case Scripting.DriveTypeConst.Remote
                        Return "Remote Disk"
                    Case Else
                        Return "Local Disk"
                End Select
            Else
                Return "File Folder"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Matches DefaultMember Path, so using the object as a string yields its full path.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Path
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Folder
        Return VB6Variant.ConvertToType(Of VB6Folder)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Folder) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Folder)(obj)
    End Operator

End Class
