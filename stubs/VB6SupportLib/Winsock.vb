' Stand-in for the COM class VB6SupportLib.Winsock (the MSWinsock socket that 014's VB6Winsock
' drives) and for LockView's component ZenteBex.VB6Winsock.Winsock: one class over
' System.Net.Sockets. Data goes raw, one character per byte, as VB6 sends it.
Namespace ZenteBex.VB6Winsock

    Public Enum WinsockProtocol
        sckTCPProtocol = 0
        sckUDPProtocol = 1
    End Enum

    Public Class WinsockDataArrivalEventArgs
        Inherits EventArgs

        ''' <summary>Bytes waiting to be read with GetData.</summary>
        Public ReadOnly BytesTotal As Integer

        Public Sub New(ByVal bytesTotal As Integer)
            Me.BytesTotal = bytesTotal
        End Sub
    End Class

    <Runtime.InteropServices.ProgId("VB6SupportLib.Winsock")>
    Public Class Winsock
        Inherits DorteTia.VB6Library.VB6Component

        ' MSWinsock StateConstants
        Private Const sckClosed As Short = 0
        Private Const sckOpen As Short = 1
        Private Const sckListening As Short = 2
        Private Const sckConnecting As Short = 6
        Private Const sckConnected As Short = 7
        Private Const sckClosing As Short = 8
        Private Const sckError As Short = 9

        ' one character per byte both ways
        Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
        ' connections waiting for Accept, by request ID (any Winsock may accept them, as in VB6)
        Private Shared ReadOnly PendingConnections As New Dictionary(Of Integer, Socket)
        Private Shared m_LastRequestID As Integer

        Private ReadOnly m_Received As New List(Of Byte)
        Private m_Socket As Socket
        Private m_Listener As Socket
        Private m_Udp As UdpClient
        Private m_State As Short = sckClosed
        Private m_Context As SynchronizationContext = SynchronizationContext.Current
        ' the VB6OcxEventDispatcher of a VB6Winsock that created this object by its ProgID
        Private m_Dispatcher As Object

        Public Event DataArrival(ByVal sender As Object, ByVal e As WinsockDataArrivalEventArgs)

        Public Property LocalPort As Integer
        Public Property RemoteHost As String = ""
        Public Property RemotePort As Integer
        Public Property Protocol As WinsockProtocol = WinsockProtocol.sckTCPProtocol
        ''' <summary>Raw data as VB6 sends it; this stand-in knows no other way.</summary>
        Public Property LegacySupport As Boolean = True
        ''' <summary>Size of one socket read.</summary>
        Public Property BufferSize As Integer = 8192
        ''' <summary>Backlog of Listen.</summary>
        Public Property MaxPendingConnections As Integer = 1

        ''' <summary>Called by VB6Winsock: its events arrive through this dispatcher.</summary>
        Public Sub Initialize(ByVal dispatcher As Object)
            m_Dispatcher = dispatcher
            m_Context = SynchronizationContext.Current
        End Sub

        Public ReadOnly Property State As Short
            Get
                Return m_State
            End Get
        End Property

        Public ReadOnly Property State6 As Short
            Get
                Return m_State
            End Get
        End Property

        Public ReadOnly Property BytesReceived As Integer
            Get
                SyncLock m_Received
                    Return m_Received.Count
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property LocalHostName As String
            Get
                Return Dns.GetHostName()
            End Get
        End Property

        Public ReadOnly Property LocalIP As String
            Get
                Dim ep = TryCast(If(m_Socket, m_Listener)?.LocalEndPoint, IPEndPoint)
                Return If(ep Is Nothing, IPAddress.Loopback.ToString(), ep.Address.ToString())
            End Get
        End Property

        Public ReadOnly Property RemoteHostIP As String
            Get
                Dim ep = TryCast(m_Socket?.RemoteEndPoint, IPEndPoint)
                Return If(ep Is Nothing, "", ep.Address.ToString())
            End Get
        End Property

        Public ReadOnly Property SocketHandle As Integer
            Get
                Dim s = If(m_Socket, m_Listener)
                Return If(s Is Nothing, -1, s.Handle.ToInt32())
            End Get
        End Property

#Region "Connecting"

        ''' <summary>Connects to RemoteHost:RemotePort (or the ones given); Connect follows, or Error.</summary>
        Public Sub Connect(Optional ByVal remoteHost As Object = Nothing, Optional ByVal remotePort As Object = Nothing)
            If remoteHost IsNot Nothing AndAlso CStr(remoteHost) <> "" Then Me.RemoteHost = CStr(remoteHost)
            If remotePort IsNot Nothing AndAlso CInt(remotePort) > 0 Then Me.RemotePort = CInt(remotePort)
            ' VB6 error 40020: invalid operation at current state
            If m_State <> sckClosed Then Err.Raise(40020, "Winsock", "Invalid operation at current state")
            m_State = sckConnecting
            Dim sock As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            sock.BeginConnect(Me.RemoteHost, Me.RemotePort, AddressOf ConnectDone, sock)
        End Sub

        Private Sub ConnectDone(ByVal ar As IAsyncResult)
            Dim sock = CType(ar.AsyncState, Socket)
            Try
                sock.EndConnect(ar)
            Catch ex As Exception
                sock.Close()
                Failed(ex)
                Return
            End Try
            m_Socket = sock
            m_State = sckConnected
            Raise(Sub() Notify("Connect"))
            BeginReceive(sock)
        End Sub

        ''' <summary>Waits for connections on LocalPort; each one raises ConnectionRequest(requestID).</summary>
        Public Sub Listen()
            If m_State <> sckClosed Then Err.Raise(40020, "Winsock", "Invalid operation at current state")
            m_Listener = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            m_Listener.Bind(New IPEndPoint(IPAddress.Any, LocalPort))
            m_Listener.Listen(Math.Max(MaxPendingConnections, 1))
            If LocalPort = 0 Then LocalPort = CType(m_Listener.LocalEndPoint, IPEndPoint).Port
            m_State = sckListening
            m_Listener.BeginAccept(AddressOf AcceptDone, m_Listener)
        End Sub

        Private Sub AcceptDone(ByVal ar As IAsyncResult)
            Dim listener = CType(ar.AsyncState, Socket)
            Dim sock As Socket
            Try
                sock = listener.EndAccept(ar)
            Catch ex As ObjectDisposedException
                Return ' Close stopped listening
            End Try
            Dim requestID As Integer
            SyncLock PendingConnections
                m_LastRequestID += 1
                requestID = m_LastRequestID
                PendingConnections.Add(requestID, sock)
            End SyncLock
            Raise(Sub()
                      Notify("ConnectionRequest", requestID)
                  End Sub)
            listener.BeginAccept(AddressOf AcceptDone, listener)
        End Sub

        ''' <summary>Takes over a connection that ConnectionRequest announced.</summary>
        Public Sub Accept(ByVal requestID As Integer)
            Dim sock As Socket = Nothing
            SyncLock PendingConnections
                If PendingConnections.TryGetValue(requestID, sock) Then PendingConnections.Remove(requestID)
            End SyncLock
            ' VB6 error 40020 for a request that is not (or no longer) waiting
            If sock Is Nothing Then Err.Raise(40020, "Winsock", "Invalid operation at current state")
            If m_Listener IsNot Nothing Then StopListening()
            m_Socket = sock
            m_State = sckConnected
            BeginReceive(sock)
        End Sub

        ''' <summary>UDP: receives datagrams on LocalPort.</summary>
        Public Sub Bind(Optional ByVal localPort As Integer = -1, Optional ByVal localIP As Object = Nothing)
            If localPort >= 0 Then Me.LocalPort = localPort
            m_Udp = New UdpClient(Me.LocalPort)
            m_State = sckOpen
            m_Udp.BeginReceive(AddressOf UdpReceived, m_Udp)
        End Sub

        Private Sub UdpReceived(ByVal ar As IAsyncResult)
            Dim udp = CType(ar.AsyncState, UdpClient)
            Dim from As IPEndPoint = Nothing
            Dim data As Byte()
            Try
                data = udp.EndReceive(ar, from)
            Catch ex As ObjectDisposedException
                Return
            End Try
            Arrived(data, data.Length)
            udp.BeginReceive(AddressOf UdpReceived, udp)
        End Sub

        Public Sub Close()
            StopListening()
            If m_Udp IsNot Nothing Then m_Udp.Close() : m_Udp = Nothing
            If m_Socket IsNot Nothing Then
                Try
                    m_Socket.Shutdown(SocketShutdown.Both)
                Catch ex As SocketException
                End Try
                m_Socket.Close()
                m_Socket = Nothing
            End If
            SyncLock m_Received
                m_Received.Clear()
            End SyncLock
            m_State = sckClosed
        End Sub

        ''' <summary>Close under the name the COM class gives it (Close is a VB keyword there).</summary>
        Public Sub Close_()
            Close()
        End Sub

        Private Sub StopListening()
            If m_Listener Is Nothing Then Return
            m_Listener.Close()
            m_Listener = Nothing
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region "Receiving"

        Private Sub BeginReceive(ByVal sock As Socket)
            Dim buffer(Math.Max(BufferSize, 1) - 1) As Byte
            Try
                sock.BeginReceive(buffer, 0, buffer.Length, SocketFlags.None, Sub(ar) Received(ar, sock, buffer), Nothing)
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub Received(ByVal ar As IAsyncResult, ByVal sock As Socket, ByVal buffer As Byte())
            Dim count As Integer
            Try
                count = sock.EndReceive(ar)
            Catch ex As ObjectDisposedException
                Return ' closed here
            Catch ex As SocketException
                If m_Socket Is sock Then Failed(ex)
                Return
            End Try
            If count = 0 Then
                ' the other side closed
                m_State = sckClosing
                Raise(Sub() Notify("Close"))
                Return
            End If
            Arrived(buffer, count)
            BeginReceive(sock)
        End Sub

        Private Sub Arrived(ByVal buffer As Byte(), ByVal count As Integer)
            Dim total As Integer
            SyncLock m_Received
                m_Received.AddRange(buffer.Take(count))
                total = m_Received.Count
            End SyncLock
            Raise(Sub()
                      RaiseEvent DataArrival(Me, New WinsockDataArrivalEventArgs(total))
                      Notify("DataArrival", total)
                  End Sub)
        End Sub

        ' takes (or with remove False reads) up to maxLen bytes; -1 or less takes all
        Private Function Take(ByVal maxLen As Integer, ByVal remove As Boolean) As Byte()
            SyncLock m_Received
                Dim n As Integer = If(maxLen < 0, m_Received.Count, Math.Min(maxLen, m_Received.Count))
                Dim result = m_Received.GetRange(0, n).ToArray()
                If remove Then m_Received.RemoveRange(0, n)
                Return result
            End SyncLock
        End Function

        ' a value of a fixed size: VB6 error 40021 (out of range) when fewer bytes are waiting
        Private Function TakeFixed(ByVal size As Integer, ByVal remove As Boolean) As Byte()
            If BytesReceived < size Then Err.Raise(40021, "Winsock", "Argument is out of range")
            Return Take(size, remove)
        End Function

        ''' <summary>
        ''' The received data as the type asked for (VariantType, or the type data already has):
        ''' String (default), Byte array, Byte, Short, Integer, Single, Double or Date.
        ''' </summary>
        Public Sub GetData(ByRef data As Object, Optional ByVal dataType As Object = Nothing, Optional ByVal maxLen As Object = Nothing)
            data = ReadAs(data, dataType, If(maxLen Is Nothing, -1, CInt(maxLen)), True)
        End Sub

        Public Sub PeekData(ByRef data As Object, Optional ByVal dataType As Object = Nothing, Optional ByVal maxLen As Object = Nothing)
            data = ReadAs(data, dataType, If(maxLen Is Nothing, -1, CInt(maxLen)), False)
        End Sub

        Private Function ReadAs(ByVal data As Object, ByVal dataType As Object, ByVal maxLen As Integer, ByVal remove As Boolean) As Object
            Dim vt As Integer = If(dataType Is Nothing OrElse CInt(dataType) < 0, TypeCode(data), CInt(dataType))
            Select Case vt
                Case VariantType.Byte : Return TakeFixed(1, remove)(0)
                Case VariantType.Short : Return BitConverter.ToInt16(TakeFixed(2, remove), 0)
                Case VariantType.Integer : Return BitConverter.ToInt32(TakeFixed(4, remove), 0)
                Case VariantType.Single : Return BitConverter.ToSingle(TakeFixed(4, remove), 0)
                Case VariantType.Double : Return BitConverter.ToDouble(TakeFixed(8, remove), 0)
                Case VariantType.Date : Return Date.FromOADate(BitConverter.ToDouble(TakeFixed(8, remove), 0))
                Case VariantType.Array Or VariantType.Byte : Return Take(maxLen, remove)
                Case Else : Return Latin1.GetString(Take(maxLen, remove))
            End Select
        End Function

        Private Shared Function TypeCode(ByVal data As Object) As Integer
            If TypeOf data Is Byte() Then Return VariantType.Array Or VariantType.Byte
            If data Is Nothing Then Return VariantType.String
            Return VarType(data)
        End Function

        Public Sub GetData_Str(ByRef data As String, ByVal typ As Short, ByVal maxLen As Integer)
            data = CStr(ReadAs(data, typ, maxLen, True))
        End Sub

        Public Sub GetData_ByteArr(ByRef data As Byte(), ByVal typ As Short, ByVal maxLen As Integer)
            data = Take(maxLen, True)
        End Sub

        Public Sub GetData_Byte(ByRef data As Byte, ByVal typ As Short, ByVal maxLen As Integer)
            data = CByte(ReadAs(data, VariantType.Byte, maxLen, True))
        End Sub

        Public Sub GetData_Int(ByRef data As Short, ByVal typ As Short, ByVal maxLen As Integer)
            data = CShort(ReadAs(data, VariantType.Short, maxLen, True))
        End Sub

        Public Sub GetData_Lng(ByRef data As Integer, ByVal typ As Short, ByVal maxLen As Integer)
            data = CInt(ReadAs(data, VariantType.Integer, maxLen, True))
        End Sub

        Public Sub GetData_Sng(ByRef data As Single, ByVal typ As Short, ByVal maxLen As Integer)
            data = CSng(ReadAs(data, VariantType.Single, maxLen, True))
        End Sub

        Public Sub GetData_Dbl(ByRef data As Double, ByVal typ As Short, ByVal maxLen As Integer)
            data = CDbl(ReadAs(data, VariantType.Double, maxLen, True))
        End Sub

        Public Sub GetData_Date(ByRef data As Date, ByVal typ As Short, ByVal maxLen As Integer)
            data = CDate(ReadAs(data, VariantType.Date, maxLen, True))
        End Sub

        Public Sub PeekData_Str(ByRef data As String, ByVal typ As Short, ByVal maxLen As Integer)
            data = CStr(ReadAs(data, typ, maxLen, False))
        End Sub

        Public Sub PeekData_ByteArr(ByRef data As Byte(), ByVal typ As Short, ByVal maxLen As Integer)
            data = Take(maxLen, False)
        End Sub

        Public Sub PeekData_Byte(ByRef data As Byte, ByVal typ As Short, ByVal maxLen As Integer)
            data = CByte(ReadAs(data, VariantType.Byte, maxLen, False))
        End Sub

        Public Sub PeekData_Int(ByRef data As Short, ByVal typ As Short, ByVal maxLen As Integer)
            data = CShort(ReadAs(data, VariantType.Short, maxLen, False))
        End Sub

        Public Sub PeekData_Lng(ByRef data As Integer, ByVal typ As Short, ByVal maxLen As Integer)
            data = CInt(ReadAs(data, VariantType.Integer, maxLen, False))
        End Sub

        Public Sub PeekData_Sng(ByRef data As Single, ByVal typ As Short, ByVal maxLen As Integer)
            data = CSng(ReadAs(data, VariantType.Single, maxLen, False))
        End Sub

        Public Sub PeekData_Dbl(ByRef data As Double, ByVal typ As Short, ByVal maxLen As Integer)
            data = CDbl(ReadAs(data, VariantType.Double, maxLen, False))
        End Sub

        Public Sub PeekData_Date(ByRef data As Date, ByVal typ As Short, ByVal maxLen As Integer)
            data = CDate(ReadAs(data, VariantType.Date, maxLen, False))
        End Sub

#End Region

#Region "Sending"

        ''' <summary>Sends a string (one byte a character), a byte array or a number's bytes.</summary>
        Public Sub SendData(ByVal data As Object)
            Dim bytes As Byte()
            If TypeOf data Is Byte() Then
                bytes = CType(data, Byte())
            ElseIf TypeOf data Is Byte Then
                bytes = {CByte(data)}
            ElseIf TypeOf data Is Short Then
                bytes = BitConverter.GetBytes(CShort(data))
            ElseIf TypeOf data Is Integer Then
                bytes = BitConverter.GetBytes(CInt(data))
            ElseIf TypeOf data Is Single Then
                bytes = BitConverter.GetBytes(CSng(data))
            ElseIf TypeOf data Is Double Then
                bytes = BitConverter.GetBytes(CDbl(data))
            ElseIf TypeOf data Is Date Then
                bytes = BitConverter.GetBytes(CDate(data).ToOADate())
            Else
                bytes = Latin1.GetBytes(CStr(data))
            End If
            Send(bytes)
        End Sub

        Private Sub Send(ByVal bytes As Byte())
            If Protocol = WinsockProtocol.sckUDPProtocol Then
                If m_Udp Is Nothing Then m_Udp = New UdpClient()
                m_Udp.Send(bytes, bytes.Length, RemoteHost, RemotePort)
            Else
                ' VB6 error 40006: wrong protocol or connection state for the requested transaction
                If m_State <> sckConnected OrElse m_Socket Is Nothing Then Err.Raise(40006, "Winsock", "Wrong protocol or connection state for the requested transaction or request")
                m_Socket.Send(bytes)
            End If
            Raise(Sub()
                      Notify("SendProgress", bytes.Length, 0)
                      Notify("SendComplete")
                  End Sub)
        End Sub

        Public Sub SendData_Str(ByVal data As String)
            SendData(data)
        End Sub

        Public Sub SendData_ByteArr(ByVal data As Byte())
            SendData(data)
        End Sub

        Public Sub SendData_Byte(ByVal data As Byte)
            SendData(data)
        End Sub

        Public Sub SendData_Int(ByVal data As Short)
            SendData(data)
        End Sub

        Public Sub SendData_Lng(ByVal data As Integer)
            SendData(data)
        End Sub

        Public Sub SendData_Sng(ByVal data As Single)
            SendData(data)
        End Sub

        Public Sub SendData_Dbl(ByVal data As Double)
            SendData(data)
        End Sub

        Public Sub SendData_Date(ByVal data As Date)
            SendData(data)
        End Sub

#End Region

#Region "Events"

        ' events reach the thread that created the socket (the forms' thread) when it has one
        Private Sub Raise(ByVal action As Action)
            If m_Context IsNot Nothing Then
                m_Context.Post(Sub(state) action(), Nothing)
            Else
                action()
            End If
        End Sub

        ' the VB6 event of the VB6Winsock that owns this socket, if one does
        Private Sub Notify(ByVal eventName As String, ParamArray args() As Object)
            If m_Dispatcher Is Nothing Then Return
            Select Case args.Length
                Case 0 : m_Dispatcher.DispatchEvent0(eventName)
                Case 1 : m_Dispatcher.DispatchEvent(eventName, args(0))
                Case Else : m_Dispatcher.DispatchEvent2(eventName, args(0), args(1))
            End Select
        End Sub

        Private Sub Failed(ByVal ex As Exception)
            m_State = sckError
            ' socket errors keep their WSA number (10061 refused...); others are 40006 (bad state)
            Dim code As Integer = If(TypeOf ex Is SocketException, CType(ex, SocketException).ErrorCode, 40006)
            ' VB6's Number is 16-bit: numbers above 32767 arrive wrapped, as in VB6
            Dim number As Short = CShort(If(code > Short.MaxValue, code - 65536, code))
            Raise(Sub()
                      If m_Dispatcher Is Nothing Then Return
                      Dim description As String = ex.Message
                      Dim cancelDisplay As Boolean = True
                      m_Dispatcher.DispatchErrorEvent("Error", number, description, code, "Winsock", "", 0, cancelDisplay)
                  End Sub)
        End Sub

#End Region

    End Class

End Namespace
