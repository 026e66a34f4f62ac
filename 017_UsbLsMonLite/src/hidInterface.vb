' Wraps an open HID FileStream. A background reader thread fills an eight-slot ring of 64-byte
' buffers, and each packet first passes through a chain of filters that can swallow it or remove
' themselves. Packets that are not swallowed are published by advancing rxStuff, and GetPacket
' drains them by advancing rxFetch. Writes always go out as 63-byte reports, and
' ExchangeUsbCommands pairs writes with polled reads to run a list of commands.
Imports Microsoft.Win32.SafeHandles
Imports System.IO
Imports System.Threading


Public Class hidInterface : Implements IDisposable

    Interface PacketRxFilter
        ''' <summary>
        ''' Return False to have this filter removed from the chain after this call; set
        ''' swallowPacket True to keep the packet out of the receive queue.
        ''' </summary>
        Function ExaminePacket(dat() As Byte, ofs As Integer, length As Integer, ByRef swallowPacket As Boolean) As Boolean
    End Interface
    Class PacketRxFilterNode
        Public Filter As PacketRxFilter
        Public link As PacketRxFilterNode
    End Class
    ''' <summary>
    ''' Sentinel head: it never holds a Filter, so removing the first real node only ever changes
    ''' firstFilter.link.
    ''' </summary>
    Private firstFilter As New PacketRxFilterNode
    ''' <summary>
    ''' Pushes onto the head without a lock, retrying if another thread changed the head in between,
    ''' so the newest filter runs first.
    ''' </summary>
    Public Sub AddFilter(filt As PacketRxFilter)
        Dim node As New PacketRxFilterNode
        node.Filter = filt
        Do
            Dim relink = firstFilter.link
            node.link = relink
            If Interlocked.CompareExchange(firstFilter.link, node, relink) Is relink Then Return
        Loop
    End Sub
    ''' <summary>
    ''' Runs every filter in turn. Because result is passed ByRef, any one filter can swallow the
    ''' packet, and the True result reaches later filters.
    ''' </summary>
    Public Function RunFilters(dat() As Byte, ofs As Integer, length As Integer) As Boolean
        Dim slowPrv = firstFilter
        Dim slowCur = slowPrv.link
        Dim result As Boolean = False
        If dat(0) = 999 AndAlso dat(1) = 90 AndAlso dat(2) = 1 Then
            ezLogger.LogString("RxRaw:" & hexArr(dat, ofs, length))
        End If
        Do While slowCur IsNot Nothing
            If Not slowCur.Filter.ExaminePacket(dat, ofs, length, result) Then
                If slowPrv Is firstFilter Then
                    ' The head link can race with AddFilter, so it is swapped with
                    ' CompareExchange; links deeper in the chain are only changed from this reader
                    ' thread.
                    If Interlocked.CompareExchange(firstFilter.link, slowCur.link, slowCur) IsNot slowCur Then
                        ' A filter was pushed at the head meanwhile; unlink from its new predecessor.
                        slowPrv = firstFilter.link
                        Do While slowPrv.link IsNot slowCur
                            slowPrv = slowPrv.link
                        Loop
                        slowPrv.link = slowCur.link
                    End If
                Else
                    slowPrv.link = slowCur.link
                End If
            Else
                slowPrv = slowCur
            End If
            ' After an unlink, slowPrv stays put, so the node that replaced the removed one is
            ' examined next.
            slowCur = slowPrv.link
        Loop

        If result Then
            Interlocked.Increment(packetsHandled)
        Else
            Interlocked.Increment(packetsReceived)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Pipelines the commands: writes run at most two ahead of the responses read. Each response
    ''' overwrites its own cmd entry with the received hex, so cmd also serves as the output.
    ''' </summary>
    Public Sub ExchangeUsbCommands(cmd() As String, log As Text.StringBuilder)
        Dim sb As New Text.StringBuilder
        If isAlive AndAlso Not requestDie AndAlso theStream IsNot Nothing Then
            Dim sw As Stopwatch = Stopwatch.StartNew
            Dim cmdW = 0
            Dim cmdR As Integer
            Dim cmdC As Integer = cmd.Length
            Do While cmdW < cmdC OrElse cmdR < cmdC
                ' Example: with cmdR = 0, writes 0 and 1 go out; write 2 waits until response 0
                ' has been read.
                If cmdW < cmdC AndAlso cmdW < cmdR + 2 Then
                    ' write command
                    sb.Length = 0
                    Dim txData(0 To 62) As Byte
                    Dim mStr As String = cmd(cmdW)
                    ' Hex pairs fill bytes 1 onward, and byte 0 stays zero. More than 122 hex
                    ' characters reaches byte 62, which is overwritten below, or throws past it.
                    ' An odd length throws on the last Substring.
                    For i = 0 To mStr.Length - 1 Step 2
                        txData(1 + i \ 2) = Byte.Parse(mStr.Substring(i, 2), Globalization.NumberStyles.HexNumber)
                    Next
                    ' Low byte of the command index, used as a sequence tag.
                    txData(62) = cmdW And &HFF
                    sb.AppendFormat("TX{0}:{1}", cmdW, sw.ElapsedMilliseconds)
                    WritePacket(txData, 0, 63)
                    sb.AppendFormat("...{0}", sw.ElapsedMilliseconds)
                    ' Pads the timing prefix so that the hex dump starts at column 24.
                    sb.Append(Space(24 - sb.Length))
                    sb.Append(hexArr(txData, 0, txData.Length))
                    log.AppendLine(sb.ToString)
                    cmdW += 1
                ElseIf cmdR < cmdC Then
                    ' read response
                    Dim dl As Date = Date.Now.AddMilliseconds(100)
                    sb.Length = 0
                    sb.AppendFormat("RX{0}:{1}", cmdR, sw.ElapsedMilliseconds)
                    Dim rx As [Byte]()
                    Do
                        rx = GetPacket()
                    Loop While (rx Is Nothing OrElse rx.Length < 4) AndAlso dl > Date.Now
                    If rx Is Nothing OrElse rx.Length < 4 Then
                        sb.Length = 0
                        sb.Append("COMMUNICATIONS ERROR!")
                        log.AppendLine(sb.ToString)
                        ' On timeout, the remaining cmd entries keep their command text.
                        Return
                    End If
                    sb.AppendFormat("...{0}", sw.ElapsedMilliseconds)
                    sb.Append(Space(24 - sb.Length))
                    sb.Append(hexArr(rx, 0, rx.Length))
                    cmd(cmdR) = hexArr(rx, 0, rx.Length)
                    log.AppendLine(sb.ToString)
                    cmdR += 1
                End If
            Loop
        End If
    End Sub

    Public ReadOnly Property DataReady As Boolean
        Get
            ' True while the reader has published packets that have not yet been fetched.
            Return Not rxStuff = rxFetch
        End Get
    End Property
    Private Const readerBufferSize As Integer = 8
    Private theStream As System.IO.FileStream
    Private requestDie As Boolean
    Private causeOfDeath As Exception
    Private readerThread As Threading.Thread
    Private rxStuff, rxFetch As Integer, readPacketQueue(0 To readerBufferSize - 1)() As Byte

    Public ReadOnly Property isAlive As Boolean
        Get
            Return readerThread IsNot Nothing AndAlso Not requestDie
        End Get
    End Property

    Class hidReceivedEventArgs
        Private dat() As Byte
        Private handled As Boolean
    End Class
    Public Function GetPacket() As [Byte]()
        Dim stuffNowStored As Integer = rxStuff
        ' If the reader has lapped the consumer, older packets are dropped. For example, rxStuff =
        ' 10 and rxFetch = 1 give a difference of 9 ≥ 8, so rxFetch becomes 3.
        If ((rxStuff - rxFetch) And &H7FFFFFFF) >= readerBufferSize Then rxFetch = (rxStuff - readerBufferSize + 1) And &H7FFFFFFF
        If rxFetch = rxStuff Then Return Nothing
        Dim buf = readPacketQueue(rxFetch And &H7)
        rxFetch = (rxFetch + 1) And &H7FFFFFFF
        ' ReDim Preserve allocates a new 64-byte array, so the caller gets a copy while the ring
        ' slot is reused.
        ReDim Preserve buf(63)
        Return buf
    End Function
    Public writtenPacketCount As Integer
    Public Sub WriteHexPacket(st As String)
        Dim wBuf(0 To 63 * 1 - 1) As Byte
        writtenPacketCount += 1
        ' Stops at Length - 2, so an odd trailing hex character is ignored.
        For i = 0 To st.Length - 2 Step 2
            wBuf(1 + i \ 2) = Byte.Parse(st.Substring(i, 2), Globalization.NumberStyles.HexNumber)
        Next
        ezLogger.logRxTx("Tx", wBuf, 0, 63)
        theStream.Write(wBuf, 0, 63)
        Interlocked.Increment(packetsSent)
    End Sub
    ''' <summary>
    ''' Every write is 63 bytes. Shorter data is zero-padded, and longer data makes Array.Copy
    ''' throw.
    ''' </summary>
    Public Sub WritePacket(dat() As Byte, ofs As Integer, length As Integer)
        writtenPacketCount += 1
        If length = 63 Then
            theStream.Write(dat, ofs, length)
        Else
            Dim wBuf(0 To 63 * 1 - 1) As Byte
            Array.Copy(dat, ofs, wBuf, 0, length)
            theStream.Write(wBuf, 0, 63)
        End If
        Interlocked.Increment(packetsSent)
    End Sub
    Public packetsSent, packetsReceived, packetsHandled As Integer
    Public Sub New(fs As FileStream)
        For i = 0 To readerBufferSize - 1
            Dim st(0 To 63) As Byte
            readPacketQueue(i) = st
        Next
        Restart(fs)
    End Sub
    Public Sub Restart(fs As FileStream)
        Dim intRxThread As New Threading.Thread(AddressOf readerThreadProc)
        theStream = fs
        intRxThread.IsBackground = True
        intRxThread.Name = "HID reader"
        intRxThread.Start()
    End Sub
    Public Sub readerThreadProc()
        ' Only one reader runs at a time; a second thread started by Restart exits at once if
        ' readerThread is already set.
        If Interlocked.CompareExchange(Me.readerThread, Threading.Thread.CurrentThread, Nothing) Is Nothing Then
            causeOfDeath = Nothing
            Try
                Dim rskull = 0
                Do
                    Dim st() As Byte = readPacketQueue(rxStuff And &H7)
                    Dim bytesRead As Integer = theStream.Read(st, 0, 64)
                    rskull += 1
                    ' A swallowed packet leaves rxStuff unchanged, so the next Read reuses the
                    ' same slot.
                    If Not RunFilters(st, 0, bytesRead) Then
                        rxStuff = (rxStuff + 1) And &H7FFFFFFF
                        rskull = 0
                    Else
                        If st(1) <> &HFF OrElse st(1) <> &HFF Then
                            rskull = 0
                        Else
                            rskull += 1
                        End If
                    End If
                Loop While Not requestDie And Threading.Thread.CurrentThread Is readerThread
            Catch ex As Exception
                ' Failures caused by Dispose closing the stream are not recorded.
                If Not requestDie Then causeOfDeath = ex
            End Try
            Interlocked.CompareExchange(Me.readerThread, Nothing, Threading.Thread.CurrentThread)
        End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Set before closing, so the blocked Read failing in the reader is treated as a requested
        ' stop.
        requestDie = True
        If disposing Then
            theStream.Close()
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

        GC.SuppressFinalize(Me)
    End Sub
End Class
