' Holds the activation state of one license and persists it as XML. The shared constructor loads
' Current from the license file when it can. GetActivationKey fills the fields by sending the
' license key and system signature to the activation service, and Save writes them back.
' IsComplete, GetEditionName, ExpirationDate and IsTrial derive status from the stored values. The
' shared ActivationURL and ProxyInfo properties forward their settings to
' ActivationSupport.ActivationAPI, which AssemblyResolveHandler can load from an embedded
' resource.
Imports DorteTia.VBLibrary.ParseHelpers
Imports System.Runtime.InteropServices
Imports System.IO
Imports DorteTia.VBLibrary
Imports System.Xml.Serialization
Imports System.Threading
Imports System.Windows.Forms
Imports DorteTia.VBMigrationEngine.ProGlobals

<ComVisible(True)> _
Public Class LicenseInfo

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Edition numbers that GetEditionName maps to names; 0 means not activated.
  ''' </summary>
  Private Const EDITION_EXPRESS As Integer = 1
  Private Const EDITION_PROFESSIONAL As Integer = 2
  Private Const EDITION_ENTERPRISE As Integer = 3

  Public Shared ReadOnly FileName As String

  Private Shared serverConnection As ActivationSupport.ActivationAPI = Nothing

  Public Shared Current As New LicenseInfo

  Private m_LicenseKey As String = ""
  Private m_SystemSignature As String = ""
  Private m_ActivationKey As String = ""
  Private m_ErrorMessage As String = ""
  Private m_Edition As Short = 0
  Private m_MaxLines As Integer = 0
  Private m_ExpirationDays As Short
  Private m_FeatureBits As Short
  Private m_MaxExecutions As Short
  Private m_MaxDays As Short

  ''' <summary>
  ''' Replaces the empty default Current once the file deserializes, trying up to five times and
  ''' sleeping 100 ms after each failed open or deserialize. When no file exists, nothing throws and
  ''' the default stays.
  ''' </summary>
  Shared Sub New()
    FileName = TranslateHelpers.GetLicenseFilePath()
    For k As Integer = 1 To 5
      Try
        If File.Exists(FileName) Then
          Dim xmlSerializer As New XmlSerializer(GetType(LicenseInfo))
          Using fs As New FileStream(FileName, FileMode.Open)
            Dim res As LicenseInfo = CType(xmlSerializer.Deserialize(fs), LicenseInfo)
            LicenseInfo.Current = res
            Exit For
          End Using
        End If
      Catch ex As Exception
        Thread.Sleep(100)
      End Try
    Next
  End Sub

  Private Shared m_ActivationURL As String = "http://activation.example"

  ''' <summary>
  ''' Answers only for assembly names starting with "activationsupport," in any case, loading the
  ''' assembly from bytes embedded in this one. Returning Nothing for any other name leaves
  ''' resolution to other handlers.
  ''' </summary>
  Public Shared Function AssemblyResolveHandler(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As Reflection.Assembly
    Dim curAssembly As Reflection.Assembly
    If args.Name.ToLower.StartsWith("activationsupport,") Then
      Using stream As UnmanagedMemoryStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream( _
        "DorteTia.VBMigrationEngine.ActivationSupport.dll")
        Dim nLength As Integer = CInt(stream.Length)
        Dim ActivationSupport_assembly(nLength - 1) As Byte
        stream.Read(ActivationSupport_assembly, 0, nLength)
        curAssembly = VB6Library.AssemblyLoader.Load(ActivationSupport_assembly, False)
      End Using
    Else
      Return Nothing
    End If
    Return curAssembly
  End Function

  Public Property LicenseKey() As String
    Get
      Return m_LicenseKey
    End Get
    Set(ByVal value As String)
      m_LicenseKey = value
    End Set
  End Property

  ''' <summary>
  ''' Computed on first read through VB6SupportUtils.Execute and cached. XmlSerializer reads this
  ''' getter during Save, so saving stores the computed value.
  ''' </summary>
  Public Property SystemSignature() As String
    Get
      If m_SystemSignature = "" Then
        m_SystemSignature = CStr(VB6SupportUtils.Execute("GetSystemSignature"))
      End If
      Return m_SystemSignature
    End Get
    Set(ByVal value As String)
      m_SystemSignature = value
    End Set
  End Property

  Public Property ActivationKey() As String
    Get
      Return m_ActivationKey
    End Get
    Set(ByVal value As String)
      m_ActivationKey = value
    End Set
  End Property

  Public Property ErrorMessage() As String
    Get
      Return m_ErrorMessage
    End Get
    Set(ByVal value As String)
      m_ErrorMessage = value
    End Set
  End Property

  Public Property Edition() As Short
    Get
      Return m_Edition
    End Get
    Set(ByVal value As Short)
      m_Edition = value
    End Set
  End Property

  Public Property MaxLines() As Integer
    Get
      Return m_MaxLines
    End Get
    Set(ByVal value As Integer)
      m_MaxLines = value
    End Set
  End Property

  Public Property ExpirationDays() As Short
    Get
      Return m_ExpirationDays
    End Get
    Set(ByVal value As Short)
      m_ExpirationDays = value
    End Set
  End Property

  ''' <summary>
  ''' A negative ExpirationDays means no expiry and yields a far-future sentinel date; otherwise the
  ''' result is a fixed base date plus that many days. Being read-only, this property is not written
  ''' to the XML.
  ''' </summary>
  Public ReadOnly Property ExpirationDate() As Date
    Get
      If ExpirationDays < 0 Then
        Return #1/1/9999#
      End If
      Return #5/1/2008#.AddDays(ExpirationDays)
    End Get
  End Property

  Public Property FeatureBits() As Short
    Get
      Return m_FeatureBits
    End Get
    Set(ByVal value As Short)
      m_FeatureBits = value
    End Set
  End Property

  Public Property MaxExecutions() As Short
    Get
      Return m_MaxExecutions
    End Get
    Set(ByVal value As Short)
      m_MaxExecutions = value
    End Set
  End Property

  Public Property MaxDays() As Short
    Get
      Return m_MaxDays
    End Get
    Set(ByVal value As Short)
      m_MaxDays = value
    End Set
  End Property

  ''' <summary>
  ''' Bit 0 of FeatureBits marks a trial; for example, FeatureBits 3 is a trial and 2 is not.
  ''' </summary>
  <XmlIgnore()> _
  Public ReadOnly Property IsTrial() As Boolean
    Get
      Return (m_FeatureBits And 1) <> 0
    End Get
  End Property

  ''' <summary>
  ''' Creates the license folder if needed and overwrites the file with every public read-write
  ''' property. Any failure is reported only as False.
  ''' </summary>
  Public Function Save() As Boolean
    Try
      Dim dName As String = Path.GetDirectoryName(FileName)
      If Not Directory.Exists(dName) Then
        Directory.CreateDirectory(dName)
      End If
      Dim xmlSerializer As New XmlSerializer(GetType(LicenseInfo))
      Using fs As New FileStream(FileName, FileMode.Create)
        xmlSerializer.Serialize(fs, Me)
      End Using
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' SystemSignature is read through its getter, so it is computed here if not yet set. Pass True
  ''' to also treat a stored error message as incomplete.
  ''' </summary>
  Public Function IsComplete(ByVal checkErrorMessage As Boolean) As Boolean
    If LicenseKey = "" OrElse SystemSignature = "" _
      OrElse ActivationKey = "" OrElse (ErrorMessage <> "" AndAlso checkErrorMessage) Then
      Return False
    Else
      Return True
    End If
  End Function

  Public Function IsDemoEdition() As Boolean
    Return False
  End Function

  ''' <summary>
  ''' An incomplete license reports "(Not activated yet)" whatever edition is passed, and -1 means
  ''' this license's own Edition. For example, a complete license with Edition 2 and FeatureBits 1
  ''' gives "Professional Edition (Trial)", while edition 7 gives "(Unknown edition)" with no
  ''' suffix. The trial suffix follows this instance's FeatureBits even for an edition passed in.
  ''' </summary>
  Public Function GetEditionName(Optional ByVal edition As Integer = -1) As String

    If Not IsComplete(False) Then
      edition = 0
    ElseIf edition < 0 Then
      edition = CInt(Me.Edition)
    End If

    Dim result As String

    Select Case edition
      Case 0
        Return "(Not activated yet)"
      Case EDITION_EXPRESS
        result = "Express Edition"
      Case EDITION_PROFESSIONAL
        result = "Professional Edition"
      Case EDITION_ENTERPRISE
        result = "Enterprise Edition"
      Case Else
        Return "(Unknown edition)"
    End Select

    If IsTrial Then
      result += " (Trial)"
    End If

    Return result

  End Function

  Private Shared Function IsValidURL(ByVal url As String) As Boolean
    Return System.Text.RegularExpressions.Regex.IsMatch(url, "(?i:http|https)://([\w-]+\.)+[\w-]+(/[\w- ./?%&=]*)?(?<port>:\d+)?")
  End Function

  Shared Property ActivationURL() As String

    Get
      Return m_ActivationURL
    End Get
    Set(ByVal value As String)
      ' An invalid URL is ignored silently and the previous value stays; a valid one is also
      ' pushed to the activation API.
      If Not IsValidURL(value) Then
        Return
      End If
      m_ActivationURL = value
      ActivationSupport.ActivationAPI.URLActivation = value
    End Set

  End Property

  Private Shared m_ProxyInfo As String() = New String() {}

  Shared Property ProxyInfo() As String()
    Get
      Return m_ProxyInfo
    End Get
    Set(ByVal value As String())
      ' The array is stored as given, but only a four-element array whose second element parses as
      ' an integer is pushed to the activation API, in the order address, port, user name,
      ' password. Anything else leaves the API's proxy settings unchanged.
      m_ProxyInfo = value
      If m_ProxyInfo.Length = 4 Then
        Dim dummy As Integer = 0
        If Integer.TryParse(m_ProxyInfo(1), dummy) Then
          ActivationSupport.ActivationAPI.ProxyAddress = m_ProxyInfo(0)
          ActivationSupport.ActivationAPI.ProxyPort = CInt(m_ProxyInfo(1))
          ActivationSupport.ActivationAPI.ProxyUserName = m_ProxyInfo(2)
          ActivationSupport.ActivationAPI.ProxyPassword = m_ProxyInfo(3)
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns the resulting ErrorMessage so the caller can check the outcome. On an exception only
  ''' ErrorMessage changes, to "Communication Error", and the edition, limits and activation key
  ''' keep their earlier values.
  ''' </summary>
  Public Function GetActivationKey() As String

    Try
      Dim req As New ActivationSupport.ActivationAPI.GetActivationKeyRequestMessage( _
        LicenseKey, SystemSignature)
      Dim res As ActivationSupport.ActivationAPI.GetActivationKeyResponseMessage = _
          ActivationSupport.ActivationAPI.GetActivationKey(req)
      Edition = res.Edition
      MaxLines = res.MaxLines
      ExpirationDays = res.ExpirationDays
      FeatureBits = res.FeatureBits
      MaxExecutions = res.MaxExecutions
      MaxDays = res.MaxDays
      ErrorMessage = res.ErrorMessage
      ActivationKey = res.Retval
    Catch ex As Exception
      ErrorMessage = "Communication Error"
    End Try

    Return ErrorMessage

  End Function

  ''' <summary>
  ''' Hands this whole instance to VB6SupportUtils.Execute and converts the result to Boolean.
  ''' </summary>
  Public Function DecodeActivationKey() As Boolean
    Return CBool(VB6SupportUtils.Execute("DecodeActivationKey", Me))
  End Function

  ''' <summary>
  ''' Sends the license key, solution ID and code to the activation service; on success it fills
  ''' lengths, sets ParsingStep and returns the service's array. On failure it shows a message box,
  ''' returns an empty array and leaves lengths untouched.
  ''' </summary>
  Public Function GetStatementInfo(ByVal sol As VBSolution, ByVal code As String, ByRef lengths() As Integer) As Integer()

    Try
      Dim res As ActivationSupport.ActivationAPI.GetStatementInfoResponseMessage = _
          ActivationSupport.ActivationAPI.GetStatementInfo(New ActivationSupport.ActivationAPI.GetStatementInfoRequestMessage _
                                                               (LicenseKey, sol.ID, code))
      lengths = res.Lengths
      ParsingStep = res.ParsingStep
      Return res.Retval
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message, "Error contacting DorteTia server", _
        MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return New Integer() {}
    End Try

  End Function

End Class
