' Tracks which program version last ran and when an online version check last happened, and keeps
' both in an XML file under the application data folder. The shared constructor loads that state.
' Check compares the running version, clears the type library cache on a change, runs at most one
' online check per day and saves when anything changed. CheckNewVersion fills NewOnlineVersion and
' NewOnlineVersionDate when the server reports a different version.
Imports System.IO
Imports System.Net
Imports System.Xml.Serialization
Imports DorteTia.VBLibrary

Public Class VersionChecker

    Public Shared ReadOnly VersionFileName As String
    ''' <summary>
    ''' Starts as an empty instance and is replaced by the deserialized file when that loads; on any
    ''' load error the empty instance stays.
    ''' </summary>
    Private Shared Current As New VersionChecker

    Shared Sub New()
        VersionFileName = TranslateHelpers.GetVBMPAppDataPath() & "\VBMigrationPartner.xml"
        Try
            If File.Exists(VersionFileName) Then
                Dim serializer As New XmlSerializer(GetType(VersionChecker))
                Using stream As New FileStream(VersionFileName, FileMode.Open)
                    Current = CType(serializer.Deserialize(stream), VersionChecker)
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function Check(version As String) As Boolean
        Dim save As Boolean = False
        If Current.Version <> version Then
            ResetData()
            Current.Version = version
            save = True
        End If
        If CheckNewVersion() Then save = True
        If save Then VersionChecker.Save()
        ' Always returns True; the result does not report whether the cache was reset or whether a
        ' check ran.
        Return True
    End Function

    Private Shared Function Save() As Boolean
        Try
            Dim dirName As String = Path.GetDirectoryName(VersionFileName)
            If Not Directory.Exists(dirName) Then
                Directory.CreateDirectory(dirName)
            End If
            Dim serializer As New XmlSerializer(GetType(VersionChecker))
            Using stream As New FileStream(VersionFileName, FileMode.Create)
                serializer.Serialize(stream, Current)
            End Using
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Shared Sub ResetData()
        TypeLibIndex.ResetCache()
    End Sub

    Public Shared NewOnlineVersion As String = ""
    Public Shared NewOnlineVersionDate As String = ""

    Private Shared Function CheckNewVersion(Optional forceCheck As Boolean = False) As Boolean
        ' A check already done today returns False, so Check does not save just because of this
        ' step.
        If Not forceCheck AndAlso Current.LastCheck = Date.Today Then Return False
        Try
            Dim Version As String = ""
            Dim ReleaseDate As String = ""
            GetVersionInfo(Version, ReleaseDate)
            Dim parts() As String = Current.Version.Split("."c)
            ' Reformats the stored version with two-digit minor and build parts before comparing,
            ' so 3.5.7 becomes 3.05.07. A version without three numeric parts throws, and the
            ' comparison is skipped.
            Dim buffer As String = String.Format("{0}.{1:00}.{2:00}", CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
            If Not String.IsNullOrEmpty(Version) Then
                If buffer <> Version Then
                    NewOnlineVersion = Version
                    NewOnlineVersionDate = ReleaseDate
                End If
            End If
        Catch ex As Exception
        End Try
        ' LastCheck is set even when the request failed, so a failed check is not retried until
        ' the next day.
        Current.LastCheck = Date.Today
        Return True
    End Function

    Private Shared Sub GetVersionInfo(ByRef Version As String, ByRef ReleaseDate As String)
        Dim ThisUrl As String = "http://www.versioncheck.example/GetVbmpVersion.aspx"
        Dim ThisRequest As HttpWebRequest = CType(WebRequest.Create(ThisUrl), HttpWebRequest)
        ThisRequest.Timeout = 6000

        ' Proxy settings come from LicenseInfo.ProxyInfo: index 0 is the host and 1 the port, and
        ' when exactly four entries exist, 2 and 3 are the user name and password. A non-numeric
        ' port leaves the default proxy in place.
        If LicenseInfo.ProxyInfo.Length > 1 Then
            Dim intPort As Integer = 0
            Dim portString As String = LicenseInfo.ProxyInfo(1)
            If Integer.TryParse(portString, intPort) Then
                Dim webProxy As WebProxy = New WebProxy(LicenseInfo.ProxyInfo(0), CInt(LicenseInfo.ProxyInfo(1)))
                webProxy.BypassProxyOnLocal = True
                If LicenseInfo.ProxyInfo.Length = 4 AndAlso Not String.IsNullOrEmpty(LicenseInfo.ProxyInfo(2)) Then
                    webProxy.Credentials = New System.Net.NetworkCredential(LicenseInfo.ProxyInfo(2), LicenseInfo.ProxyInfo(3))
                End If
                ThisRequest.Proxy = webProxy
            End If
        End If

        Using ThisResponse As HttpWebResponse = CType(ThisRequest.GetResponse(), HttpWebResponse)
            Using reader As StreamReader = New StreamReader(ThisResponse.GetResponseStream)
                Dim source As String = reader.ReadToEnd()
                Dim parts() As String = Functions.SplitLines(source)
                ' The response's first line is the version and the second is the release date;
                ' with fewer lines, both ByRef values stay empty.
                If parts.Length >= 2 Then
                    Version = parts(0)
                    ReleaseDate = parts(1)
                End If
            End Using
        End Using

    End Sub

    Public Property Version As String = ""
    Public Property LastCheck As Date

End Class
