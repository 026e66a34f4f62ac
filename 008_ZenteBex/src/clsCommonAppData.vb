' Creates a company folder, with an application folder inside it, under the machine-wide common
' application data folder and returns the application folder's path. GetAppDataFolderPath stores
' both names in shared fields before anything else runs, because both path helpers rebuild their
' path from those fields on every call. CreateFolders makes only the levels that are missing and
' grants the Everyone SID Modify on each new one; folders that already exist keep their current
' permissions. If that step throws, the folder is created without changing permissions, and the
' path is returned either way.
Imports System
Imports System.IO
Imports System.Security.Principal
Imports System.Security.AccessControl

Public Class clsCommonAppData

    ''' <summary>
    ''' Shared across all callers, so each call overwrites the names used by every later path
    ''' lookup.
    ''' </summary>
    Private Shared _applicationFolder As String
    Private Shared _companyFolder As String

    Private Shared Function ApplicationFolderPath() As String

        Return System.IO.Path.Combine(CompanyFolderPath, _applicationFolder)

    End Function

    Private Shared Function CompanyFolderPath() As String

        Return System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _companyFolder)

    End Function


    Public Shared Function GetAppDataFolderPath(ByVal companyName As String, ByVal applicationName As String) As String

        Try

            _companyFolder = companyName
            _applicationFolder = applicationName

            CreateFolders()

        Catch ex As Exception

            ' Any error here is swallowed, so the caller gets no sign that creation failed.
            Try
                ' Folder permissions can't be set everywhere (Mono): the folder is still made.
                System.IO.Directory.CreateDirectory(ApplicationFolderPath())
                System.IO.File.AppendAllText("C:\T\CADERR.log", Now & ": " & ex.ToString())
            Catch ex2 As Exception

            End Try

        End Try

        ' Returned even when neither attempt created the folder.
        Return ApplicationFolderPath()

    End Function

    Private Shared Sub CreateFolders()

        Dim everyoneSid As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)

        Dim companyDirectoryInfo As DirectoryInfo = Nothing
        Dim applicationDirectoryInfo As DirectoryInfo = Nothing

        Dim acl As DirectorySecurity
        Dim rule As AccessRule

        ' Determine whether the company directory exists.
        If (Not System.IO.Directory.Exists(CompanyFolderPath)) Then
            ' Create the company directory 
            companyDirectoryInfo = System.IO.Directory.CreateDirectory((CompanyFolderPath))

            ' ***** Set security for company directory *****
            acl = companyDirectoryInfo.GetAccessControl()
            ' No inheritance flags, so this grant covers the company folder itself but not its
            ' contents.
            rule = New FileSystemAccessRule(everyoneSid, FileSystemRights.Modify, AccessControlType.Allow)
            Dim modified As Boolean
            ' With Add, the rule is merged into any existing allow entry for the same SID; the
            ' modified result is not checked.
            acl.ModifyAccessRule(AccessControlModification.Add, rule, modified)
            companyDirectoryInfo.SetAccessControl(acl)
            ' ***** End Company Folder permissions settings *****
        End If

        ' Determine whether the application directory exists.
        If (Not System.IO.Directory.Exists(ApplicationFolderPath)) Then
            ' Create the application directory 
            applicationDirectoryInfo = System.IO.Directory.CreateDirectory(ApplicationFolderPath)

            ' ***** Set security for application directory *****
            acl = applicationDirectoryInfo.GetAccessControl()
            ' Container and object inheritance pass Modify on to files and subfolders created
            ' inside later.
            rule = New FileSystemAccessRule(everyoneSid,
                                            FileSystemRights.Modify,
                                            InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit,
                                            PropagationFlags.None,
                                            AccessControlType.Allow)

            Dim modified As Boolean
            acl.ModifyAccessRule(AccessControlModification.Add, rule, modified)
            applicationDirectoryInfo.SetAccessControl(acl)

            ' ***** End Application Folder permissions settings *****

        End If

    End Sub

End Class
