' Client-side calls are shipped to a remote activation endpoint. Each public call such as Ping or
' GetActivationKey wraps itself in a delegate and passes it with its arguments to Invoke. Invoke
' goes through RemoteInvoke to RemoteInvokeCore, which packs both into an InvocationInfo and turns
' it into bytes: BinaryFormatter serialization, then GZip, then Rijndael. Those bytes are POSTed
' to Activation.aspx, and the reply is unpacked the same way and cast to the expected type.
' URLActivation and the proxy settings are shared static state read on every call, so they must be
' set before the first one.
Imports System
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

<Serializable()> _
Public Class ActivationAPI
	''' <summary>
	''' Base address of the activation site. It must be non-null before any remote call, since
	''' RemoteInvokeCore calls EndsWith on it and appends a trailing slash to this shared field.
	''' </summary>
	Public Shared URLActivation As String
    ''' <summary>
    ''' Empty by default, so RemoteInvokeCore's Length check keeps the system default proxy until an
    ''' address is assigned.
    ''' </summary>
    Private Shared m_ProxyAddress As String = ""
    Private Shared m_ProxyPort As Integer = 0
    ''' <summary>
    ''' Empty by default. Credentials are attached to the proxy only when this is non-empty, paired
    ''' with ProxyPassword.
    ''' </summary>
    Private Shared m_ProxyUserName As String = ""
    Private Shared m_ProxyPassword As String = ""

    Public Shared Property ProxyAddress() As String
        Get
            Return m_ProxyAddress
        End Get
        Set(value As String)
            m_ProxyAddress = value
        End Set
    End Property

    Public Shared Property ProxyPort() As Integer
        Get
            Return m_ProxyPort
        End Get
        Set(value As Integer)
            m_ProxyPort = value
        End Set
    End Property

    Public Shared Property ProxyUserName() As String
        Get
            Return m_ProxyUserName
        End Get
        Set(value As String)
            m_ProxyUserName = value
        End Set
    End Property

    Public Shared Property ProxyPassword() As String
        Get
            Return m_ProxyPassword
        End Get
        Set(value As String)
            m_ProxyPassword = value
        End Set
    End Property

    Public Delegate Function PingDelegate(ByVal data As String) As String
	''' <summary>
	''' Wraps this same method in a PingDelegate and sends it with the data string, so the string
	''' that comes back is whatever the remote side returns.
	''' </summary>
	Public Shared Function Ping(ByVal data As String) As String
		Return Invoke(Of String)(New PingDelegate(AddressOf Ping), data)
	End Function

    <Serializable()>
    Public Class GetActivationKeyResponseMessage
        Public Retval As String
        Public Edition As Int16
        Public MaxLines As Integer
        Public ExpirationDays As Short
        Public FeatureBits As Short
        Public MaxExecutions As Int16
        Public MaxDays As Int16
        Public ErrorMessage As String

        Sub New()

        End Sub

        Sub New(ByVal retval As String, edition As Int16, maxLines As Integer, expirationDays As Int16, featureBits As Int16, maxExecutions As Int16, maxDays As Int16, errorMessage As String)
            Me.Retval = retval
            Me.Edition = edition
            Me.MaxLines = maxLines
            Me.ExpirationDays = expirationDays
            Me.FeatureBits = featureBits
            Me.MaxExecutions = maxExecutions
            Me.MaxDays = maxDays
            Me.ErrorMessage = errorMessage
        End Sub

    End Class

    <Serializable()>
    Public Class GetActivationKeyRequestMessage

        Public LicKey As String
        Public SysSig As String

        Sub New()

        End Sub

        Sub New(ByVal licKey As String, ByVal sysSig As String)
            Me.LicKey = licKey
            Me.SysSig = sysSig
        End Sub
    End Class

    Public Delegate Function GetActivationKeyDelegate(request As GetActivationKeyRequestMessage) As GetActivationKeyResponseMessage
    ''' <summary>
    ''' Sends a delegate to itself plus the request, and casts the decrypted reply to
    ''' GetActivationKeyResponseMessage; a reply of another type throws InvalidCastException.
    ''' </summary>
    Public Shared Function GetActivationKey(request As GetActivationKeyRequestMessage) As GetActivationKeyResponseMessage
        Return Invoke(Of GetActivationKeyResponseMessage)(New GetActivationKeyDelegate(AddressOf GetActivationKey), request)
    End Function

    <Serializable()>
    Public Class GetStatementInfoResponseMessage
        Public Retval As Integer()
        Public Lengths As Integer()
        Public ParsingStep As Integer
        Sub New()

        End Sub

        Sub New(ByVal retval As Integer(), ByVal lengths As Integer(), ByVal parsingStep As Integer)
            Me.Retval = retval
            Me.Lengths = lengths
            Me.ParsingStep = parsingStep
        End Sub
    End Class

    <Serializable()>
    Public Class GetStatementInfoRequestMessage
        Public LicenceKey As String
        Public MigrationId As String
        Public Code As String

        Sub New(ByVal licenseKey As String, ByVal migrationId As String, ByVal code As String)
            Me.LicenceKey = licenseKey
            Me.MigrationId = migrationId
            Me.Code = code
        End Sub
    End Class

    Public Delegate Function GetStatementInfoDelegate(ByVal request As GetStatementInfoRequestMessage) As GetStatementInfoResponseMessage
    Public Shared Function GetStatementInfo(request As GetStatementInfoRequestMessage) As GetStatementInfoResponseMessage
        Return Invoke(Of GetStatementInfoResponseMessage)(New GetStatementInfoDelegate(AddressOf GetStatementInfo), request)
    End Function

    Private Shared Function GetResources(ByVal name As String) As Byte()
        ' Reads an embedded resource of this assembly whole. The DirectCast throws if the stream
        ' returned is not an UnmanagedMemoryStream.
        Using stream As UnmanagedMemoryStream = DirectCast(Assembly.GetExecutingAssembly().GetManifestResourceStream(name), UnmanagedMemoryStream)
            ' The buffer is sized to the exact resource length; a single Read then fills it.
            Dim ms As Byte() = New Byte(CInt(stream.Length - 1)) {}
            stream.Read(ms, 0, CInt(stream.Length))
            Return ms
        End Using
    End Function

    ''' <summary>
    ''' Serializes any object graph, then compresses and encrypts it. The two embedded resources
    ''' serve as the cipher key and IV.
    ''' </summary>
    Public Shared Function EncryptAndCompress(ByVal graph As Object) As Byte()
        Dim formatter As New BinaryFormatter()

        Using stream As New MemoryStream()
            formatter.Serialize(stream, graph)
            Dim Version As Byte() = GetResources("AppVersion.bin")
            Dim Release As Byte() = GetResources("AppRelease.bin")
            Return EncryptAndCompress(stream.ToArray, Version, Release)
        End Using
    End Function

    ''' <summary>
    ''' Inverse of EncryptAndCompress(Object): decrypts and decompresses with the same two
    ''' resources, then deserializes the result into an object.
    ''' </summary>
    Public Shared Function DecryptAndDecompress(ByVal data As Byte()) As Object
        Dim formatter As New BinaryFormatter()
        Dim Version As Byte() = GetResources("AppVersion.bin")
        Dim Release As Byte() = GetResources("AppRelease.bin")
        Using stream As New MemoryStream(DecryptAndDecompress(data, Version, Release))
            Return formatter.Deserialize(stream)
        End Using
    End Function

    Private Shared Function EncryptAndCompress(ByVal input As Byte(), ByVal Version As Byte(), ByVal Release As Byte()) As Byte()
        If input Is Nothing Then
            Throw New ArgumentNullException("input")
        End If

        Dim MemStreamZipped As New MemoryStream()

        ' leaveOpen is True so MemStreamZipped stays readable after the GZip stream is closed.
        ' Closing writes the GZip footer, which must happen before ToArray below.
        Using ZipOutput As New GZipStream(MemStreamZipped, CompressionMode.Compress, True)
            ZipOutput.Write(input, 0, input.Length)
            ZipOutput.Flush()
            ZipOutput.Close()
        End Using

        ' Compression happens before encryption, because compressing ciphertext would gain
        ' nothing. PKCS7 padding lets the decryptor strip the fill bytes again.
        Dim cipher As New RijndaelManaged()
        cipher.Padding = PaddingMode.PKCS7
        Dim ms As New MemoryStream()

        ' Version becomes the key and Release the IV. FlushFinalBlock writes the padded last
        ' block, so ms holds the full ciphertext before ToArray.
        Using cs As New CryptoStream(ms, cipher.CreateEncryptor(Version, Release), CryptoStreamMode.Write)
            cs.Write(MemStreamZipped.ToArray(), 0, CInt(MemStreamZipped.Length))
            cs.FlushFinalBlock()

            Return ms.ToArray()
        End Using
    End Function

    Private Shared Function DecryptAndDecompress(ByVal input As Byte(), ByVal Version As Byte(), ByVal Release As Byte()) As Byte()
        If input Is Nothing Then
            Throw New ArgumentNullException("input")
        End If

        If Version Is Nothing Then
            Throw New ArgumentNullException("key")
        End If

        If Release Is Nothing Then
            Throw New ArgumentNullException("iv")
        End If

        Dim cipher As New RijndaelManaged()
        cipher.Padding = PaddingMode.PKCS7
        ' Padding only adds bytes, so a buffer as long as the ciphertext is large enough for the
        ' plaintext.
        Dim bufferEncrypted As Byte() = New Byte(input.Length - 1) {}

        Using cs As New CryptoStream(New MemoryStream(input), cipher.CreateDecryptor(Version, Release), CryptoStreamMode.Read)
            cs.Read(bufferEncrypted, 0, bufferEncrypted.Length)
        End Using

        ' Decompression runs over the decrypted bytes, reversing the compress-then-encrypt order
        ' used when sending.
        Using ZipOutput As New GZipStream(New MemoryStream(bufferEncrypted), CompressionMode.Decompress, False)
            Return ReadAllBytes(ZipOutput)
        End Using
    End Function

    Private Shared Function ReadAllBytes(ByVal zip As GZipStream) As Byte()
        If zip Is Nothing Then
            Throw New ArgumentNullException("zip")
        End If

        ' Reads the decompressed stream in 100-byte steps, doubling the buffer whenever the next
        ' step would not fit. Example: the first Read returns 100, so the buffer grows from 100 to
        ' 200. The second Read returns 40, so the loop ends and 140 bytes are copied into a buffer
        ' of exact size.
        Dim chunkSize As Integer = 100
        Dim data As Byte() = New Byte(chunkSize - 1) {}
        Dim index As Integer = 0
        Dim bytesRead As Integer = 0
        Dim totalRead As Integer = 0

        Do
            If data.Length < totalRead + chunkSize Then
                Dim temp As Byte() = New Byte(data.Length * 2 - 1) {}
                Array.Copy(data, temp, data.Length)
                data = temp
            End If

            bytesRead = zip.Read(data, index, chunkSize)
            index += chunkSize
            totalRead += bytesRead
        Loop While bytesRead = chunkSize

        Dim final As Byte() = New Byte(totalRead - 1) {}
        Array.Copy(data, final, totalRead)
        Return final
    End Function

    ''' <summary>
    ''' On a WebException the call is retried once, after a 2.5-second pause. A second failure, or
    ''' any other exception, reaches the caller.
    ''' </summary>
    Private Shared Function RemoteInvoke(Of TRetval)(ByVal [function] As [Delegate], ByVal ParamArray arguments As Object()) As TRetval
        Try
            Return RemoteInvokeCore(Of TRetval)([function], arguments)
        Catch ex As WebException
            Thread.Sleep(2500)
            Return RemoteInvokeCore(Of TRetval)([function], arguments)
        End Try
    End Function

    <Serializable()>
    Public Class InvocationInfo
        Public [Function] As [Delegate]
        Public Arguments As Object()

        Public Sub New(ByVal [function] As [Delegate], ByVal ParamArray arguments As Object())
            Me.Function = [function]
            Me.Arguments = arguments
        End Sub

        Public Function ToByteArray() As Byte()
            Return EncryptAndCompress(Me)
        End Function

        Public Shared Function FromByteArray(Of T)(ByVal data As Byte()) As T
            Return DirectCast(DecryptAndDecompress(data), T)
        End Function

        ''' <summary>
        ''' Calls the stored delegate with the stored arguments through late binding, returning its
        ''' result as Object.
        ''' </summary>
        Public Function DynamicInvoke() As Object
            Return Me.Function.DynamicInvoke(Me.Arguments)
        End Function
    End Class

    Private Shared Function RemoteInvokeCore(Of TRetval)(ByVal [function] As [Delegate], ByVal ParamArray arguments As Object()) As TRetval
        ' The delegate and arguments are serialized together, so every argument must be
        ' serializable for ToByteArray to succeed.
        Dim info As New InvocationInfo([function], arguments)
        Dim data As Byte() = info.ToByteArray()

        If Not URLActivation.EndsWith("/") Then
            URLActivation &= "/"
        End If

        Dim request As WebRequest = WebRequest.Create(URLActivation & "Activation.aspx")

        ' Starts from the system default proxy; an explicitly set ProxyAddress replaces it, using
        ' ProxyPort.
        Dim proxy As WebProxy = WebProxy.GetDefaultProxy()

        If ProxyAddress.Length > 0 Then
            proxy = New WebProxy(ProxyAddress, ProxyPort)
        End If

        ' Requests to local addresses skip the proxy, whichever proxy was chosen.
        proxy.BypassProxyOnLocal = True

        If ProxyUserName.Length > 0 Then
            proxy.Credentials = New NetworkCredential(ProxyUserName, ProxyPassword)
        End If

        request.Proxy = proxy

        request.Method = "Post"

        ' The request stream is closed before GetResponse so the full encrypted body is sent
        ' first.
        Dim reqstream As Stream = request.GetRequestStream()
        reqstream.Write(data, 0, data.Length)
        reqstream.Close()

        Dim stream As Stream = request.GetResponse().GetResponseStream()
        Dim formatter As New BinaryFormatter()
        Dim buffer As Byte() = New Byte(4095) {}

        Using dataStream As New MemoryStream()
            ' Copies the response in 4096-byte pieces until Read returns 0, because the total
            ' response length is not known in advance.
            Dim read As Integer = stream.Read(buffer, 0, buffer.Length)

            Do While read > 0
                dataStream.Write(buffer, 0, read)
                read = stream.Read(buffer, 0, buffer.Length)
            Loop

            stream.Close()
            ' The whole response body is decrypted, decompressed and deserialized, then cast to
            ' the type the caller asked for.
            Return DirectCast(DecryptAndDecompress(dataStream.ToArray()), TRetval)
        End Using
    End Function

    ''' <summary>
    ''' Single public entry for remote calls. TRetval must match the type of object the server sends
    ''' back, or the final cast throws.
    ''' </summary>
    Public Shared Function Invoke(Of TRetval)(ByVal [function] As [Delegate], ByVal ParamArray arguments As Object()) As TRetval
        Return RemoteInvoke(Of TRetval)([function], arguments)
    End Function
End Class
