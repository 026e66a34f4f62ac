' Keeps an XML-persisted index of type libraries and their interop assemblies in a cache folder.
' The shared constructor calls SetTlbCachePath, which fixes the folder and loads index.xml into
' the shared Instance. AddTypeLibInfo and RemoveTypeLibInfo change that list and rewrite the file
' at once, and the Search functions scan the list in order. TypeLibInfo describes one entry and
' derives its folder and interop path from TypeLibIndex.DirectoryName, so the path must be set
' before those paths are computed.
Imports System.IO
Imports System.Xml.Serialization

Public Class TypeLibIndex

    Friend Shared Instance As TypeLibIndex
    Friend Shared FileName As String
    Public Shared DirectoryName As String

    Sub New()
    End Sub

    Public Property TypeLibInfos As New List(Of TypeLibInfo)

    Shared Sub New()
        SetTlbCachePath("")
    End Sub

    Public Shared Sub SetTlbCachePath(tlbCachePath As String)
        If String.IsNullOrEmpty(tlbCachePath) Then tlbCachePath = TranslateHelpers.GetVBMPAppDataPath() & "\Interop"
        ' A relative path is resolved against the application's directory, so the cache location
        ' does not depend on the current working directory.
        If Not Path.IsPathRooted(tlbCachePath) Then tlbCachePath = Path.Combine(My.Application.Info.DirectoryPath, tlbCachePath)
        DirectoryName = tlbCachePath
        FileName = ParseHelpers.CombinePath(DirectoryName, "index.xml")
        ' Each call replaces Instance with the index read from the new folder, dropping the list
        ' held for the old folder.
        Instance = LoadIndex(FileName)
    End Sub

    Public Shared Sub ResetCache()
        ' Errors are ignored, so a failed delete still lets the in-memory list be cleared.
        On Error Resume Next
        TranslateHelpers.DirectoryDelete(DirectoryName,, 1)
        TranslateHelpers.FileDelete(FileName)
        Instance.TypeLibInfos.Clear()
    End Sub

    ''' <summary>
    ''' Returns a new, empty index when the file is missing or cannot be read or deserialized, so a
    ''' corrupt file yields an empty list instead of an error.
    ''' </summary>
    Private Shared Function LoadIndex(fileName As String) As TypeLibIndex
        Try
            If File.Exists(fileName) Then
                Using stream As New FileStream(fileName, FileMode.Open)
                    Dim xml As New XmlSerializer(GetType(TypeLibIndex), "")
                    Return CType(xml.Deserialize(stream), TypeLibIndex)
                End Using
            End If
        Catch ex As Exception
        End Try
        Return New TypeLibIndex
    End Function

    Public Shared Sub Save()
        If Instance Is Nothing Then Return
        Try
            If Not Directory.Exists(DirectoryName) Then Directory.CreateDirectory(DirectoryName)
            ' FileMode.Create overwrites any existing index; write errors are ignored, so a save
            ' can fail silently.
            Using stream As New FileStream(FileName, FileMode.Create)
                Dim xml As New XmlSerializer(GetType(TypeLibIndex), "")
                xml.Serialize(stream, Instance)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub AddTypeLibInfo(info As TypeLibInfo)
        ' An entry with an empty Guid is dropped without saving, since SearchByGuid returns
        ' Nothing for an empty guid and could never find it.
        If info.Guid.Length = 0 Then Return
        Instance.TypeLibInfos.Add(info)
        Save()
    End Sub

    Public Shared Sub RemoveTypeLibInfo(info As TypeLibInfo)
        Instance.TypeLibInfos.Remove(info)
        Save()
    End Sub

    Public Shared Function SearchByGuid(guid As String, version As String) As TypeLibInfo
        If guid.Length = 0 Then Return Nothing
        For Each info In Instance.TypeLibInfos
            ' Both Guid and version must match, and the first matching entry in list order is
            ' returned.
            If Functions.EqualStrings(info.Guid, guid) AndAlso Functions.EqualStrings(info.Version, version) Then Return info
        Next
        Return Nothing
    End Function

    Public Shared Function SearchByName(name As String, Optional version As String = Nothing) As TypeLibInfo
        For Each info In Instance.TypeLibInfos
            ' The name may match the library name, its namespace or its alternate name. A version
            ' of Nothing accepts any version; any other version must be equal.
            If Functions.IsAnyOf(name, info.Name, info.TypeLibraryNamespace, info.AlternateName) Then
                If version Is Nothing OrElse info.Version = version Then Return info
            End If
        Next
        Return Nothing
    End Function

End Class

Public Class TypeLibInfo

    Public Property Name As String
    Public Property AlternateName As String
    Public Property TypeLibraryNamespace As String

    Private m_Guid As String
    Public Property Guid As String
        Get
            Return m_Guid
        End Get
        Set(value As String)
            ' The value is stored upper-cased, so a Guid keeps one form however it was written;
            ' TypeLibFileName and TypeLibNumber do the same.
            m_Guid = value.ToUpper
        End Set
    End Property

    Public Property Version As String

    Private m_TypeLibFileName As String
    Public Property TypeLibFileName As String
        Get
            Return m_TypeLibFileName
        End Get
        Set(value As String)
            m_TypeLibFileName = value.ToUpper
        End Set
    End Property

    Private m_TypeLibNumber As String
    Public Property TypeLibNumber As String
        Get
            Return m_TypeLibNumber
        End Get
        Set(value As String)
            m_TypeLibNumber = value.ToUpper
        End Set
    End Property

    Public Property IsPIA As Boolean
    Public Property InteropFileName As String

    Public Property TlbImpCommand As String = ""
    Public Property IsNativeNetAssembly As Boolean

    Public Function GetFolderName() As String
        Return GetFolderName(TypeLibFileName, Version, Guid)
    End Function

    ''' <summary>
    ''' Builds the cache subfolder as libraryName_version_guid under the index folder. For example,
    ''' C:\LIBS\SAMPLE.OCX with version 2.0 and guid {ABC} gives DirectoryName\SAMPLE_2.0_{ABC}.
    ''' </summary>
    Public Shared Function GetFolderName(typeLibFileName As String, version As String, guid As String) As String
        Dim libraryName As String = Path.GetFileNameWithoutExtension(typeLibFileName)
        Dim buffer As String
        buffer = String.Format("{0}_{1}_{2}", libraryName, version, guid)
        Return ParseHelpers.CombinePath(TypeLibIndex.DirectoryName, buffer)
    End Function

    Public Function GetInteropFileName() As String
        Return ParseHelpers.CombinePath(GetFolderName(), InteropFileName)
    End Function

    Public Function AssemblyIsUpToDate() As Boolean
        Try
            Dim fileName As String = GetInteropFileName()
            ' Returns True only when both files exist and the type library was created strictly
            ' earlier than the interop file; any exception, such as one from an invalid path,
            ' gives False.
            Return File.Exists(TypeLibFileName) AndAlso File.Exists(fileName) AndAlso File.GetCreationTime(TypeLibFileName) < File.GetCreationTime(fileName)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
