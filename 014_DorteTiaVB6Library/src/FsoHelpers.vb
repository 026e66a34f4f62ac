' Shared helpers behind the FileSystemObject wrappers. They translate attribute flags between the
' Scripting and .NET enumerations, split paths at the last backslash and look up a file type's
' description under HKEY_CLASSES_ROOT. They also sum folder sizes and delete files or folders,
' turning access failures into VB error 70. ContainsWildcards and VB6File.ShortName both rely on
' ExtractPathAndFileName, and VB6File.Move uses IsFolder to decide whether a destination names a
' folder.
Imports Microsoft.Win32
Imports System.IO

Friend Class FsoHelpers

   Public Shared Function ContainsWildcards(ByVal source As String, _
                                            ByRef sourceFolder As String, _
                                            ByRef wildcards As String) As Boolean

      ' Only * and ? count as wildcards. On a match, "C:\tmp\*.txt" gives sourceFolder "C:\tmp\"
      ' and wildcards "*.txt". Without a wildcard, both ByRef values are left as the caller set
      ' them.
      If source.Contains("*") OrElse source.Contains("?") Then
         ExtractPathAndFileName(source, sourceFolder, wildcards)
         Return True
      End If
      Return False
   End Function

   Public Shared Function FromNetFileAttributes(ByVal value As System.IO.FileAttributes) As Scripting.FileAttribute
      ' Starts from Normal and ORs in each of the six flags that is present. Any other .NET flags,
      ' such as Temporary or Offline, are dropped.
      Dim attr As Scripting.FileAttribute = Scripting.FileAttribute.Normal

      If (value And System.IO.FileAttributes.Archive) = System.IO.FileAttributes.Archive Then
         attr = attr Or Scripting.FileAttribute.Archive
      End If
      If (value And System.IO.FileAttributes.Compressed) = System.IO.FileAttributes.Compressed Then
         attr = attr Or Scripting.FileAttribute.Compressed
      End If
      If (value And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
         attr = attr Or Scripting.FileAttribute.Directory
      End If
      If (value And System.IO.FileAttributes.Hidden) = System.IO.FileAttributes.Hidden Then
         attr = attr Or Scripting.FileAttribute.Hidden
      End If
      If (value And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
         attr = attr Or Scripting.FileAttribute.ReadOnly
      End If
      If (value And System.IO.FileAttributes.System) = System.IO.FileAttributes.System Then
         attr = attr Or Scripting.FileAttribute.System
      End If

      Return attr
   End Function


   Public Shared Function ToNetFileAttributes(ByVal value As Scripting.FileAttribute) As System.IO.FileAttributes
      ' Starts with no flags set, so the check at the end can tell whether anything was copied.
      Dim attr As System.IO.FileAttributes = CType(0, System.IO.FileAttributes)

      If (value And Scripting.FileAttribute.Archive) = Scripting.FileAttribute.Archive Then
         attr = attr Or System.IO.FileAttributes.Archive
      End If
      If (value And Scripting.FileAttribute.Compressed) = Scripting.FileAttribute.Compressed Then
         attr = attr Or System.IO.FileAttributes.Compressed
      End If
      If (value And Scripting.FileAttribute.Directory) = Scripting.FileAttribute.Directory Then
         attr = attr Or System.IO.FileAttributes.Directory
      End If
      If (value And Scripting.FileAttribute.Hidden) = Scripting.FileAttribute.Hidden Then
         attr = attr Or System.IO.FileAttributes.Hidden
      End If
      If (value And Scripting.FileAttribute.ReadOnly) = Scripting.FileAttribute.ReadOnly Then
         attr = attr Or System.IO.FileAttributes.ReadOnly
      End If
      If (value And Scripting.FileAttribute.System) = Scripting.FileAttribute.System Then
         attr = attr Or System.IO.FileAttributes.System
      End If

      ' .NET Normal is only valid on its own, so an empty result becomes Normal. For example, a
      ' Scripting value carrying none of the six flags maps to FileAttributes.Normal.
      Return If(attr = CType(0, System.IO.FileAttributes), System.IO.FileAttributes.Normal, attr)
   End Function

   Public Shared Function GetFileDescription(ByVal path As String) As String
      Dim extension As String = System.IO.Path.GetExtension(path)
      ' Takes two registry hops under HKEY_CLASSES_ROOT. The extension key's default value names
      ' the file class, and that class key's default value is the description.
      Using extensionKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(extension, False)
         If extensionKey IsNot Nothing Then
            Dim extensionInfo As String = extensionKey.GetValue("", "").ToString()
            If extensionInfo.Length > 0 Then
               Using extensionClass As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(extensionInfo, False)
                  If extensionClass IsNot Nothing Then
                     Return extensionClass.GetValue("", "").ToString()
                  End If
               End Using
            End If
         End If
      End Using
      ' A missing extension key, an empty class name or a missing class key all fall through to an
      ' empty string.
      Return ""
   End Function

   Public Shared Function GetFolderSize(ByVal path As String) As Long
      Dim result As Long = 0
      Dim folder As New System.IO.DirectoryInfo(path)

      ' Adds the length of each file in this folder, then recurses into every subfolder. Folder
      ' entries add nothing themselves.
      For Each fi As System.IO.FileInfo In folder.GetFiles()
         result += fi.Length
      Next

      For Each dir As System.IO.DirectoryInfo In folder.GetDirectories()
         result += GetFolderSize(dir.FullName)
      Next

      Return result
   End Function

   Public Shared Sub ExtractPathAndFileName(ByVal source As String, ByRef path As String, ByRef fileName As String)
      ' The path part keeps its trailing backslash, so "C:\a\b.txt" gives "C:\a\" and "b.txt".
      ' With no backslash, i is -1, so path is empty and fileName is the whole source.
      Dim i As Integer = source.LastIndexOf("\")
      path = source.Substring(0, i + 1)
      fileName = source.Substring(i + 1)
   End Sub

   Public Shared Sub DeleteFile(ByVal filePath As String, ByVal force As Boolean)
      If force Then
         ' Forced deletion skips the read-only check and deletes permanently, bypassing the
         ' recycle bin.
         My.Computer.FileSystem.DeleteFile(filePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
      Else
         ' Without force, an existing read-only file raises error 70 before any delete is
         ' attempted.
         If My.Computer.FileSystem.FileExists(filePath) AndAlso _
                (My.Computer.FileSystem.GetFileInfo(filePath).Attributes And FileAttributes.ReadOnly) _
                   = FileAttributes.ReadOnly Then
            Err.Raise(70)
         End If
         My.Computer.FileSystem.DeleteFile(filePath)
      End If
   End Sub

   Public Shared Sub DeleteFolder(ByVal folderPath As String, ByVal force As Boolean)
      If force Then
         ' Forced deletion removes the folder permanently, bypassing the recycle bin.
         My.Computer.FileSystem.DeleteDirectory(folderPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
      Else
         Try
            ' Unforced deletion also removes the folder's contents. An access denial is turned
            ' into error 70.
            My.Computer.FileSystem.DeleteDirectory(folderPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
         Catch ex As UnauthorizedAccessException
            Err.Raise(70)
         End Try
      End If
   End Sub

   Public Shared Function IsFolder(ByVal path As String) As Boolean
      ' Drops a trailing backslash first, so "C:\tmp\" is checked as "C:\tmp".
      If path.EndsWith("\") Then
         path = path.Substring(0, path.Length - 1)
      End If
      ' An attribute value of -1, or one without the Directory bit, counts as not a folder. Each
      ' check reads the attributes through its own GetFileInfo call.
      If My.Computer.FileSystem.GetFileInfo(path).Attributes = CType(-1, System.IO.FileAttributes) OrElse _
         (My.Computer.FileSystem.GetFileInfo(path).Attributes And System.IO.FileAttributes.Directory) _
               <> System.IO.FileAttributes.Directory Then
         Return False
      End If
      Return True
   End Function

End Class
