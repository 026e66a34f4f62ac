Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

'TcpObject - added to hold state of socket instance at time it's created

<Attributes.Experimental("Grammer and logic error contain. Control: C# Queue socket", "")>
Class LockServTask

    ''' <summary>
    ''' Starts non-signalled, so the accept loop waits until a callback signals it.
    ''' </summary>
    Private AllDone As ManualResetEvent = New ManualResetEvent(False)
    Private TcpSocket As Socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

    Sub New()

        ''Define server socket to use ipV4 protocol


        TcpSocket.Bind(New IPEndPoint(IPAddress.Parse("127.0.0.1"), 4308))
        ' Up to 100 pending connections can queue before they are accepted.
        TcpSocket.Listen(100)

''Server Loop
        Do While True
            ' Reset comes before BeginAccept so that a Set from this accept's callback is never
            ' cleared by the next pass.
            AllDone.Reset() ''re-set the event value to non-signalled, so we can force the thread to pause again

            ''kick-off the listening call
            TcpSocket.BeginAccept(1024, New AsyncCallback(AddressOf AcceptReceiveCallback), New TcpObject())

            ''reset the wait back to it's original --closed-- state, until


            ''a client connects and we get one back 
            AllDone.WaitOne()

        Loop

    End Sub

#Region "Server Threads"

#Region "AcceptReceiveCallback - Accepts incoming connections"

    ''' <summary>
    ''' Signals first, so the loop can post the next BeginAccept while this connection is still
    ''' being handled.
    ''' </summary>
    Private Sub AcceptReceiveCallback(ByVal result As IAsyncResult)

        'Call Signal to force Lock Server loop through the wait state. 
        AllDone.Set()

        Dim NewTcpObject As TcpObject = CType(result.AsyncState, TcpObject)
        ' Must be ended with the same IAsyncResult that BeginAccept handed to this callback.
        Dim rLength As Integer
        Dim Handler As Socket = TcpSocket.EndAccept(NewTcpObject.Buffer, rLength, result)

        Dim cRequest As String = Encoding.ASCII.GetString(NewTcpObject.Buffer, 0, rLength)

        Console.WriteLine(String.Format("{0} ({1} bytes)", cRequest, rLength))

        'Store handler in a new TcpObject
        Dim NewObject As New TcpObject
        NewObject.WorkSocket = Handler

        'Call again the reception
        Handler.BeginReceive(NewObject.Buffer, 0, CInt(NewObject.BufferSize), SocketFlags.None, New AsyncCallback(AddressOf BeginReceiveCallback), NewObject)



    End Sub

#End Region 'AcceptReceiveCallback - Accepts incoming connections

#Region "BeginReceiveCallback - Accepts incoming connections"

    Private Sub BeginReceiveCallback(ByVal result As IAsyncResult)

        Dim NewObject As TcpObject = CType(result.AsyncState, TcpObject)
        ' EndReceive returns 0 when the peer has shut down its side.
        Dim rLength As Integer
        Try
            rLength = NewObject.WorkSocket.EndReceive(result)
        Catch ex As SocketException
            NewObject.WorkSocket.Close()
            Return
        End Try

        If (rLength > 0) Then
            Dim cMessage As String = Encoding.ASCII.GetString(NewObject.Buffer, 0, rLength)
            Console.WriteLine(String.Format("{0} ({1} bytes)", cMessage, rLength))

            NewObject.WorkSocket.BeginReceive(NewObject.Buffer, 0, CInt(NewObject.BufferSize), SocketFlags.None, New AsyncCallback(AddressOf BeginReceiveCallback), NewObject)
        Else
            NewObject.WorkSocket.Close()
        End If

    End Sub

#End Region 'BeginReceiveCallback - Accepts incoming connections
#End Region 'Server Threads
    ''' <summary>
    ''' Per-connection state handed between async calls through AsyncState.
    ''' </summary>
    Public Class TcpObject
        Public Property WorkSocket As Socket
        ''' <summary>
        ''' Typed as Object, so callers convert it with CInt before use.
        ''' </summary>
        Public Property BufferSize As Object = 256
        ''' <summary>
        ''' A VB array bound is the upper index, so this holds 257 bytes. A receive fills at most
        ''' BufferSize (256) of them.
        ''' </summary>
        Public Property Buffer As Byte() = New Byte(256) {}
        Public Property SB As StringBuilder = New StringBuilder
    End Class

End Class
