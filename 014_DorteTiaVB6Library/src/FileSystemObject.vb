' Rebuilds the Scripting runtime's drive, file and text-stream objects on top of System.IO.
' VB6Drives and VB6Files are filled once, when they are built, from the logical drives or from one
' folder's files. They hand out VB6Drive and VB6File wrappers around DriveInfo and FileInfo.
' VB6File hands copying, deleting and moving to a new VB6FileSystemObject, and opening to
' VB6TextStream. A VB6TextStream open method must run before any read or write, because it creates
' the single reader or writer that the other members use. Each class except VB6Files converts to
' and from VB6Variant through a pair of widening operators.
Imports System.IO
Imports System.Text

#Region "Collections"

<VB6Object("Scripting.Drives", DefaultMember:="Item")> _
Public Class VB6Drives
   Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6Drive)

   ''' <summary>
   ''' The drive list is read only here, at construction. There is one entry per logical drive,
   ''' keyed by the root name the runtime returns, such as "C:\".
   ''' </summary>
   Friend Sub New()
      For Each driveName As String In System.Environment.GetLogicalDrives()
         Add(driveName, New VB6Drive(driveName))
      Next
   End Sub

   ''' <summary>
   ''' Late-bound callers pass an Object. A String goes to the drive-letter lookup, and anything
   ''' else is converted with CInt and used as a position.
   ''' </summary>
   Default Public Overloads ReadOnly Property Item(ByVal key As Object) As VB6Drive
      Get
         If TypeOf key Is String Then Return Item(CStr(key))
         Return Item(CInt(key))
      End Get
   End Property

   ''' <summary>
   ''' Compares in lower case against each drive's Path, such as "C:". The first drive in collection
   ''' order whose Path starts with the key is returned.
   ''' </summary>
   Default Public Overloads ReadOnly Property Item(ByVal key As String) As VB6Drive
      Get
         ' As per MSDOC, accepts a drive letter followed by a colon. We extend the support to a
         ' full path, even a UNC path. We only consider the first two characters, however.
         key = FixNullString(key).ToLower() ' Case JUST don't matter here, by default in VB6.

         ' Accepts an empty key for no drive.
         If key.Length > 0 Then
            ' Only the first two characters are compared. "C:\Windows\System32" becomes "c:",
            ' which matches the drive whose Path is "C:". A one-character key such as "d" matches
            ' the first drive whose Path starts with "d".
            If key.Length > 2 Then key = key.Substring(0, 2)

            For Each drive As VB6Drive In Me
               If drive.Path.ToLower().StartsWith(key) Then
                  Return drive
               End If
            Next
            ' A non-empty key that matches no drive raises 35601 with the message "Element not
            ' found".
            Err.Raise(35601, , "Element not found")
            Return Nothing
         Else
            ' An empty key returns Nothing without raising.
            Return Nothing
         End If
      End Get
   End Property

   Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As VB6Drive
      Get
         ' Positional access goes straight to the base collection, so the order is the one
         ' GetLogicalDrives gave at construction.
         Return MyBase.Item(index)
      End Get
   End Property


   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Drives
      ' Conversion from a VB6Variant is handed to VB6Variant.ConvertToType. The same operator pair
      ' is repeated on VB6Drive, VB6File and VB6TextStream so that Variant assignment works in
      ' both directions.
      Return VB6Variant.ConvertToType(Of VB6Drives)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6Drives) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator

End Class

<VB6Object("Scripting.Files", DefaultMember:="Item")> _
Public Class VB6Files
   Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6File)

   ''' <summary>
   ''' Lists only the files directly inside the folder, without subfolders. Each entry is keyed by
   ''' the bare file name, while each VB6File keeps the full path. Directory.GetFiles throws if the
   ''' folder does not exist.
   ''' </summary>
   Friend Sub New(ByVal path As String)
      For Each filePath As String In System.IO.Directory.GetFiles(path)
         Dim fileName As String = System.IO.Path.GetFileName(filePath)
         Add(fileName, New VB6File(filePath))
      Next
   End Sub

End Class

#End Region

#Region "Class objects"

<VB6Object("Scripting.Drive", DefaultMember:="Path")> _
Public Class VB6Drive

#If SUPPORTS_VB6_FILESYSTEMOBJECT Then
   ''' <summary>
   ''' Created from a root name such as "C:\". Most properties read live values from it on each
   ''' call.
   ''' </summary>
   Private m_DriveInfo As System.IO.DriveInfo
   ''' <summary>
   ''' Built on the first RootFolder access and then reused for the life of this drive object.
   ''' </summary>
   Private m_RootFolder As VB6Folder

   Friend Sub New(ByVal driveName As String)
      m_DriveInfo = New System.IO.DriveInfo(driveName)
   End Sub

   Public ReadOnly Property AvailableSpace() As Long
      Get
         ' Space usable by the current user, which can be less than FreeSpace when disk quotas
         ' apply.
         Return m_DriveInfo.AvailableFreeSpace
      End Get
   End Property

   Public ReadOnly Property DriveLetter() As String
      Get
         ' Takes the first character of the root name and upper-cases it, so "c:\" gives "C".
         Return m_DriveInfo.Name.Substring(0, 1).ToUpper
      End Get
   End Property

   Public ReadOnly Property DriveType() As Scripting.DriveTypeConst
      Get
         ' Maps .NET drive kinds onto the Scripting enumeration. Network becomes Remote, and both
         ' Unknown and NoRootDirectory become UnknownType.
         Select Case m_DriveInfo.DriveType
            Case System.IO.DriveType.CDRom
               Return Scripting.DriveTypeConst.CDRom
            Case System.IO.DriveType.Fixed
               Return Scripting.DriveTypeConst.Fixed
            Case System.IO.DriveType.Network
               Return Scripting.DriveTypeConst.Remote
            Case System.IO.DriveType.Ram
               Return Scripting.DriveTypeConst.RamDisk
            Case System.IO.DriveType.Removable
               Return Scripting.DriveTypeConst.Removable
            Case System.IO.DriveType.Unknown, System.IO.DriveType.NoRootDirectory
               Return Scripting.DriveTypeConst.UnknownType
         End Select
      End Get
   End Property

   Public ReadOnly Property FileSystem() As String
      Get
         Return m_DriveInfo.DriveFormat
      End Get
   End Property

   Public ReadOnly Property FreeSpace() As Long
      Get
         Return m_DriveInfo.TotalFreeSpace
      End Get
   End Property

   Public ReadOnly Property IsReady() As Boolean
      Get
         Return m_DriveInfo.IsReady
      End Get
   End Property

   Public ReadOnly Property Path() As String
      Get
         ' Takes the first two characters, upper-cased, so root "C:\" gives "C:". VB6Drives
         ' matches keys against this value and ToString returns it.
         Return m_DriveInfo.Name.Substring(0, 2).ToUpper
      End Get
   End Property

   Public ReadOnly Property RootFolder() As VB6Folder
      Get
         If m_RootFolder Is Nothing Then
            ' Uses the full root name with its trailing backslash. "C:\" names the drive root,
            ' whereas "C:" would mean the current directory on that drive.
            m_RootFolder = New VB6Folder(m_DriveInfo.Name)
         End If
         Return m_RootFolder
      End Get
   End Property

   Public ReadOnly Property SerialNumber() As Integer
      Get
         ' Passes the two-character Path, such as "C:", to the native helper.
         Return APIWrappers.GetSerialNumber(Path)
      End Get
   End Property

   <VB6Annotation(WarningID:=VB6WarningID.FileSystemObject_ShareName)> _
   <Obsolete("ShareName property isn't supported. This replacement property always returns an empty string.")> _
   Public ReadOnly Property ShareName() As String
      Get
         Return ""
      End Get
   End Property

   Public ReadOnly Property TotalSize() As Long
      Get
         Return m_DriveInfo.TotalSize
      End Get
   End Property

   Public ReadOnly Property VolumeName() As String
      Get
         Return m_DriveInfo.VolumeLabel
      End Get
   End Property

   ''' <summary>
   ''' Path is the default member, so a drive used as text yields a value such as "C:".
   ''' </summary>
   Public Overrides Function ToString() As String
      Return Path
   End Function

   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Drive
      Return VB6Variant.ConvertToType(Of VB6Drive)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6Drive) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator
#End If
End Class

<VB6Object("Scripting.File", DefaultMember:="Path")> _
Public Class VB6File

#If SUPPORTS_VB6_FILESYSTEMOBJECT Then
   ''' <summary>
   ''' Set to Nothing by Delete. Every member that reads it calls EnsureFileIsValid first, so a
   ''' deleted wrapper raises error 53 instead of a NullReferenceException.
   ''' </summary>
   Private m_FileInfo As System.IO.FileInfo = Nothing

   Friend Sub New(ByVal filePath As String)
      m_FileInfo = New System.IO.FileInfo(filePath)
   End Sub

   Private Sub EnsureFileIsValid()
      If m_FileInfo Is Nothing Then
         Err.Raise(53)
      End If
   End Sub

   Public Property Attributes() As Scripting.FileAttribute
      Get
         EnsureFileIsValid()
         ' Only the six flags that FsoHelpers maps survive; any other attribute bits read from
         ' disk are dropped.
         Return FsoHelpers.FromNetFileAttributes(m_FileInfo.Attributes)
      End Get
      Set(ByVal value As Scripting.FileAttribute)
         EnsureFileIsValid()
         ' Replaces the whole attribute set, so a caller must OR in any existing flags it wants to
         ' keep.
         m_FileInfo.Attributes = FsoHelpers.ToNetFileAttributes(value)
      End Set
   End Property

   Public Sub Copy(ByVal destination As String, Optional ByVal overWriteFiles As Boolean = True)
      EnsureFileIsValid()
      Dim fso As New VB6FileSystemObject()
      ' Copies through the FileSystemObject path, overwriting by default. This wrapper keeps
      ' pointing at the source file afterwards.
      fso.CopyFile(Path, destination, overWriteFiles)
   End Sub

   Public ReadOnly Property DateCreated() As Date
      Get
         EnsureFileIsValid()
         Return m_FileInfo.CreationTime
      End Get
   End Property

   Public ReadOnly Property DateLastAccessed() As Date
      Get
         EnsureFileIsValid()
         Return m_FileInfo.LastAccessTime
      End Get
   End Property

   Public ReadOnly Property DateLastModified() As Date
      Get
         EnsureFileIsValid()
         Return m_FileInfo.LastWriteTime
      End Get
   End Property

   Public Sub Delete(Optional ByVal force As Boolean = False)
      EnsureFileIsValid()
      Dim fso As New VB6FileSystemObject()
      fso.DeleteFile(m_FileInfo.FullName, force)
      ' Marks the wrapper invalid once the file is gone, so later calls raise error 53 rather than
      ' reading stale FileInfo data.
      m_FileInfo = Nothing
   End Sub

   Public ReadOnly Property Drive() As VB6Drive
      Get
         EnsureFileIsValid()
         ' Builds a new VB6Drive on each call from the path root, such as "C:\".
         Return New VB6Drive(System.IO.Path.GetPathRoot(m_FileInfo.FullName))
      End Get
   End Property

   Public Sub Move(ByVal destination As String)
      EnsureFileIsValid()
      Dim fso As New VB6FileSystemObject()
      fso.MoveFile(m_FileInfo.FullName, destination)
      ' A folder destination keeps the file's own name. Moving "C:\a\x.txt" to "D:\b\" leaves it
      ' at "D:\b\x.txt". m_FileInfo still describes the old path at this point and supplies that
      ' name.
      If FsoHelpers.IsFolder(destination) Then
         ' Update FileNamePath
         destination = System.IO.Path.Combine(destination, m_FileInfo.Name)
      End If
      ' Repoints the wrapper at the new location so that Path, Name and the other properties
      ' follow the moved file.
      m_FileInfo = New System.IO.FileInfo(destination)
   End Sub

   Public ReadOnly Property Name() As String
      Get
         EnsureFileIsValid()
         Return m_FileInfo.Name
      End Get
   End Property

   Public Function OpenAsTextStream( _
      Optional ByVal ioMode As Scripting.IOMode = Scripting.IOMode.ForReading, _
      Optional ByVal format As Scripting.Tristate = Scripting.Tristate.TristateFalse) _
      As VB6TextStream

      EnsureFileIsValid()
      Dim ts As New VB6TextStream()
      ' The file is opened right away in the requested mode. The caller owns the returned stream
      ' and must close it.
      ts.OpenAsTextStream(m_FileInfo.FullName, ioMode, format)
      Return ts
   End Function

   Public ReadOnly Property ParentFolder() As VB6Folder
      Get
         EnsureFileIsValid()
         ' Returns a new VB6Folder for the containing directory on each access.
         Return New VB6Folder(m_FileInfo.DirectoryName)
      End Get
   End Property

   Public ReadOnly Property Path() As String
      Get
         EnsureFileIsValid()
         Return m_FileInfo.FullName
      End Get
   End Property

   Public ReadOnly Property ShortName() As String
      Get
         EnsureFileIsValid()
         Dim fileName As String
         Dim folderPath As String = ""
         fileName = ""
         ' Splits the short path at its last backslash, so "C:\PROGRA~1\LONGFI~1.TXT" yields
         ' "LONGFI~1.TXT".
         FsoHelpers.ExtractPathAndFileName(ShortPath, folderPath, fileName)
         Return fileName
      End Get
   End Property

   Public ReadOnly Property ShortPath() As String
      Get
         EnsureFileIsValid()
         ' Asks Windows, through the native helper, for the 8.3 form of the full path.
         Return APIWrappers.GetShortFileName(m_FileInfo.FullName)
      End Get
   End Property

   Public ReadOnly Property Size() As Long
      Get
         EnsureFileIsValid()
         Return m_FileInfo.Length
      End Get
   End Property

   Public ReadOnly Property [Type]() As String
      Get
         EnsureFileIsValid()
         ' Comes from the registry file-type lookup for the extension. An unregistered extension
         ' gives an empty string.
         Return FsoHelpers.GetFileDescription(m_FileInfo.FullName)
      End Get
   End Property

   Public Overrides Function ToString() As String
      Return Path
   End Function

   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6File
      Return VB6Variant.ConvertToType(Of VB6File)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6File) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator

#End If
End Class

' TextStream class
<VB6Object("Scripting.TextStream")> _
Public Class VB6TextStream
   Implements IDisposable

#If SUPPORTS_VB6_FILESYSTEMOBJECT Then
   ''' <summary>
   ''' Each open creates exactly one of the reader and the writer, chosen by the I/O mode. Members
   ''' for the other direction find theirs Nothing and raise error 54.
   ''' </summary>
   Private m_FileStream As System.IO.FileStream = Nothing
   Private m_StreamReader As System.IO.StreamReader = Nothing
   Private m_StreamWriter As System.IO.StreamWriter = Nothing
   ''' <summary>
   ''' Every character read is appended here, including skipped text and one NewLine per ReadLine.
   ''' Line and Column are computed from this buffer, and writes never touch it.
   ''' </summary>
   Private m_Buffer As New System.Text.StringBuilder()

   ' Methods to create a StreamTexter object
   Friend Sub OpenAsTextStream(ByVal fileName As String, _
                               Optional ByVal ioMode As Scripting.IOMode = Scripting.IOMode.ForReading, _
                               Optional ByVal format As Scripting.Tristate = Scripting.Tristate.TristateFalse)

      ' Opens an existing file only, because create is passed as False. ForReading and ForWriting
      ' therefore need the file to exist, while ForAppending maps to Append.
      m_FileStream = System.IO.File.Open(fileName, IOMode2FileMode(ioMode, False), _
         IOMode2FileAccess(ioMode), IOMode2FileShare(ioMode))
      CreateStreamReaderAndWriter(ioMode, format = Scripting.Tristate.TristateTrue)
   End Sub

   Friend Sub CreateTextFile(ByVal fileName As String, _
                             Optional ByVal overwrite As Boolean = True, _
                             Optional ByVal unicode As Boolean = False)

      If System.IO.File.Exists(fileName) Then
         If overwrite Then
            ' Deletes an existing file with force, which bypasses the read-only check in
            ' FsoHelpers.DeleteFile.
            FsoHelpers.DeleteFile(fileName, True)
         Else
            VB6Errors.FileAlreadyExists(Nothing)
         End If
      End If

      ' CreateNew with FileShare.None opens the new file for writing only and shares it with no
      ' one.
      m_FileStream = System.IO.File.Open(fileName, FileMode.CreateNew, FileAccess.Write, FileShare.None)
      ' unicode True selects UTF-16; otherwise Encoding.Default is used.
      CreateStreamReaderAndWriter(Scripting.IOMode.ForWriting, unicode)
   End Sub

   Friend Sub OpenTextFile(ByVal fileName As String, _
                           Optional ByVal ioMode As Scripting.IOMode = Scripting.IOMode.ForReading, _
                           Optional ByVal create As Boolean = False, _
                           Optional ByVal format As Scripting.Tristate = Scripting.Tristate.TristateFalse)

      ' Without create, a missing file is reported as file-not-found before File.Open is
      ' attempted.
      If (Not create) AndAlso Not System.IO.File.Exists(fileName) Then
         VB6Errors.FileNotFound(Nothing)
      End If

      ' create switches reading to OpenOrCreate and writing to Create, which also empties an
      ' existing file.
      m_FileStream = System.IO.File.Open(fileName, IOMode2FileMode(ioMode, create), _
                        IOMode2FileAccess(ioMode), IOMode2FileShare(ioMode))
      CreateStreamReaderAndWriter(ioMode, format = Scripting.Tristate.TristateTrue)

   End Sub

   ' VB6Textstream Methods 
   Public ReadOnly Property AtEndOfLine() As Boolean
      Get
         ' Peek does not consume the character. 13 is CR, 10 is LF and -1 means nothing is left,
         ' so the end of the stream also counts as the end of a line.
         Dim i As Integer = m_StreamReader.Peek()
         Return i = 13 OrElse i = 10 OrElse i = -1
      End Get
   End Property

   Public ReadOnly Property AtEndOfStream() As Boolean
      Get
         Return m_StreamReader.EndOfStream
      End Get
   End Property

   Public Sub Close()
      m_FileStream.Close()
   End Sub

   Public ReadOnly Property Column() As Integer
      Get
         ' Splits the text read so far on NewLine and measures the last piece. After ReadLine of
         ' "abc" the last piece is empty, giving 1. A following Read(2) of "de" makes it "de",
         ' giving 3.
         Dim tmp() As String = System.Text.RegularExpressions.Regex.Split(m_Buffer.ToString(), _
                                                                          System.Environment.NewLine)
         Dim s As String = tmp(tmp.Length - 1)
         ' Trimming CR and LF stops a half-read line break, such as a lone CR at the end, from
         ' counting as a column.
         Return s.Trim((Char.ConvertFromUtf32(13) + Char.ConvertFromUtf32(10)).ToCharArray()).Length() + 1
      End Get
   End Property

   Public ReadOnly Property Line() As Integer
      Get
         ' Counts the pieces after splitting on NewLine. An empty buffer gives 1, and each
         ' completed ReadLine adds one, so two ReadLine calls give 3.
         Return System.Text.RegularExpressions.Regex.Split(m_Buffer.ToString(), System.Environment.NewLine).Length()
      End Get
   End Property

   Public Function Read(ByVal characters As Integer) As String
      If m_StreamReader Is Nothing Then
         Err.Raise(54)
      End If

      ' The array is sized to the request. StreamReader.Read may return fewer characters near the
      ' end, so only count characters are kept. A request of 0 makes an empty array and returns an
      ' empty string.
      Dim chars(0 To characters - 1) As Char
      Dim count As Integer = m_StreamReader.Read(chars, 0, characters)
      Dim s As String = New String(chars, 0, count)
      m_Buffer.Append(s)
      Return s
   End Function

   Public Function ReadAll() As String
      If m_StreamReader Is Nothing Then
         Err.Raise(54)
      End If

      ' Reads from the current position to the end, so text already returned by earlier reads is
      ' not repeated.
      Dim s As String = m_StreamReader.ReadToEnd()
      m_Buffer.Append(s)
      Return s
   End Function

   Public Function ReadLine() As String
      If m_StreamReader Is Nothing Then
         Err.Raise(54)
      End If

      ' ReadLine strips the line break, so a NewLine is appended to the buffer in its place to
      ' keep Line and Column in step.
      Dim s As String = m_StreamReader.ReadLine()
      m_Buffer.Append(s & System.Environment.NewLine)
      Return s
   End Function

   Public Sub Skip(ByVal characters As Integer)
      ' Skipped text goes through Read, so it still advances Line and Column.
      Read(characters)
   End Sub

   Public Sub SkipLine()
      ' Goes through ReadLine, so a skipped line is counted by Line like a read one.
      ReadLine()
   End Sub

   Public Sub Write(ByVal text As String)
      If m_StreamWriter Is Nothing Then
         Err.Raise(54)
      End If

      ' AutoFlush is on, so each Write reaches the FileStream immediately.
      m_StreamWriter.Write(text)
   End Sub

   Public Sub WriteBlankLines(ByVal lines As Integer)
      If m_StreamWriter Is Nothing Then
         Err.Raise(54)
      End If

      ' A count of zero or less writes nothing.
      For i As Integer = 1 To lines
         WriteLine()
      Next
   End Sub

   Public Sub WriteLine(Optional ByVal text As String = "")
      If m_StreamWriter Is Nothing Then
         Err.Raise(54)
      End If

      ' The default empty text writes only a line terminator, which is what WriteBlankLines relies
      ' on.
      m_StreamWriter.WriteLine(text)
   End Sub

   ' Internal helper methods
   Private Function IOMode2FileMode(ByVal mode As Scripting.IOMode, ByVal create As Boolean) As System.IO.FileMode

      ' This code is borrowed from the FileOpen function in VB6 Language.bas 
      Select Case mode
         ' Appending ignores create, because FileMode.Append opens an existing file or creates a
         ' new one.
         Case Scripting.IOMode.ForAppending
            Return System.IO.FileMode.Append
         Case Scripting.IOMode.ForReading
            ' Open fails on a missing file, while OpenOrCreate creates an empty one.
            Return IIf(create, System.IO.FileMode.OpenOrCreate, System.IO.FileMode.Open)
         Case Scripting.IOMode.ForWriting
            ' Truncate empties an existing file and fails if it is missing; Create makes the file
            ' or empties it.
            Return IIf(create, System.IO.FileMode.Create, System.IO.FileMode.Truncate)
      End Select
   End Function

   Private Function IOMode2FileAccess(ByVal mode As Scripting.IOMode) As System.IO.FileAccess

      ' This code is borrowed from the FileOpen function in VB6 Language.bas 
      If mode = Scripting.IOMode.ForAppending Then
         ' FileMode.Append is only accepted with write-only access, so appending must not ask for
         ' Read.
         Return System.IO.FileAccess.Write
      ElseIf mode = Scripting.IOMode.ForReading Then
         Return System.IO.FileAccess.Read
      ElseIf mode = Scripting.IOMode.ForWriting Then
         Return System.IO.FileAccess.Write
      End If
   End Function

   Private Function IOMode2FileShare(ByVal mode As Scripting.IOMode) As System.IO.FileShare

      ' This code is borrowed from the FileOpen function in VB6 Language.bas 
      If mode = Scripting.IOMode.ForReading Then
         ' Readers let other handles read the same file, while writers and appenders hold it
         ' exclusively.
         Return System.IO.FileShare.Read
      Else
         Return System.IO.FileShare.None
      End If
   End Function

   Private Sub CreateStreamReaderAndWriter( _
      ByVal ioMode As Scripting.IOMode, _
      Optional ByVal unicode As Boolean = False)

      Dim enc As Encoding = IIf(unicode, System.Text.Encoding.Unicode, System.Text.Encoding.Default)

      ' Every mode other than ForReading gets a writer, so appending and writing share this
      ' branch.
      If ioMode = Scripting.IOMode.ForReading Then
         m_StreamReader = New StreamReader(m_FileStream, enc)
      Else
         m_StreamWriter = New StreamWriter(m_FileStream, enc)
         ' Close only closes the FileStream, so flushing after each write keeps buffered text in
         ' the writer from being lost.
         m_StreamWriter.AutoFlush = True
      End If
   End Sub

   ' IDisposable
   Private disposedValue As Boolean = False        ' handles multiple calls

   ' IDisposable
   Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
      ' The close runs only on the first call, so repeated Dispose calls do not close again.
      If Not Me.disposedValue Then
         Me.Close()
      End If
      Me.disposedValue = True
   End Sub

#Region " IDisposable Support "
   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

#End If

   ' Implicite operators
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6TextStream
      Return VB6Variant.ConvertToType(Of VB6TextStream)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6TextStream) As VB6Variant
      Return VB6Variant.ConvertFromType(obj)
   End Operator

End Class
#End Region
