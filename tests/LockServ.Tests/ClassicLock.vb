''' <summary>
''' A classic lock (memory format 1, 2048 pages) on the far end of a pseudo-terminal: it answers the
''' commands of the classic sync (clsSyncMem, NewSyncForClassicLock) from its own memory and takes
''' the sync's writes. A page is 512 data bytes, then blockType, iparam (4), mainblockRef (6),
''' writeCount (8) and param1 (12), as clsMemLock.importPageBytes reads them. Packets are framed as
''' the server frames them (modCommMisc.arrToPacket out, clsComm.poll_data in).
''' </summary>
Friend Class ClassicLock
    Inherits clsComm

    ''' <summary>Format 1: pages, data and page size; zones sys 0-1, f-pages 2-31, users 32-63, log 65-1791, code 1792-2047;
    ''' five f-pages (0 lock, 1 status, 2 LAN, 3 user pointers, 4 user states), 32 users.</summary>
    Public Shared ReadOnly Format As UShort() = {1, 2048, 512, 528, 0, 2, 2, 30, 32, 32, 65, 1727, 5, 32, 3, 1, 4, 1, 1792, 256, 128}
    Public Const Version As String = "S5v1.23"
    Public Const ChangeSeed As Integer = &H1234
    Public ReadOnly SN As Byte()
    Public ReadOnly Pages(2047)() As Byte
    Public Revision As UInteger = 7
    ''' <summary>Seconds since 1/1/2000 (UTC) on the lock's clock.</summary>
    Public Clock As UInteger
    ''' <summary>The temperature probe's calibration factors (base, scale, square) and its raw count.</summary>
    Public Base As Integer = 2686, Scale As Integer = 47320, Square As Integer = 3876
    Public Const Raw As Integer = 32500
    ''' <summary>The terminal, read by one thread and written by another, so opened once for each: a FileStream is
    ''' for one thread, and Mono's keeps a short write (a 4-byte answer, 5 bytes framed) in its 8-byte buffer until
    ''' Flush, where a Read on the same stream meanwhile wrote it out too (the server got such answers twice).</summary>
    Private ReadOnly pty, ptyOut As IO.FileStream
    Private ReadOnly pending As New Dictionary(Of Integer, Byte())
    Private writing As Byte()
    ''' <summary>The last packets done and their answers: the server sends packets again from one whose answer came
    ''' late (with the same sequence byte), and the lock answers those again without doing them twice.</summary>
    Private ReadOnly done As New Queue(Of KeyValuePair(Of String, Byte()))
    ''' <summary>A command whose next answer comes 2 s late, after the server has sent it again.</summary>
    Public Late As Integer = -1

    Public Sub New(ptyPath As String, sn As Byte())
        Me.SN = sn
        For i As Integer = 0 To 2047
            Pages(i) = MakePage(&HFF, 0, 0, Nothing)
        Next
        Dim sys(11) As Byte
        sys(0) = 1 : sys(1) = 3
        putL(sys, 4, ChangeSeed) : putL(sys, 8, 42)
        Pages(0) = MakePage(1, 5, 0, sys) : Pages(1) = MakePage(1, 5, 0, sys)
        ' Lock parameters: version, time zone +1 with DST, DST months 3 and 11, three penalty sets, volume 7, 3 PIN tries, opening time 5 s.
        Pages(2) = MakePage(2, 5, 0, {1, &H8D, 3, 11, 3, 0, 1, 0, 5, 0, 3, 0, 1, 0, 5, 0, 3, 0, 1, 0, 5, 0, 7, 3, 0, 0, 5, 0, 0, 0, 0, 0, 0, 0})
        Pages(3) = MakePage(2, 5, 1, {1})
        Pages(4) = MakePage(2, 5, 2, {1, 3, 3, 0, 0, 0, 0, 0, 0, 0, 0, 0, 16, 14, 0, 0, 44, 1, 0, 0, 192, 168, 0, 0})
        Pages(5) = MakePage(2, 5, 3, Nothing)
        Pages(6) = MakePage(2, 5, 4, Nothing)
        ' The default user (slot 0), and in slot 1 a user with access level 2 who may open latch 1.
        Pages(32) = MakePage(3, 5, 0, {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, 1})
        Pages(33) = MakePage(3, 5, 0, {&H12, &H34, &H56, &H78, &H9A, &HBC, &HDE, &HF0, 1, 2, 0, 0, 1, 0, 0, 0})
        ' The log: events 5 (1,000,000 s after 2000; 0A connection made), 7 (30 s later; 02 misc status 02, display unit reset) and 9 (258 s later;
        ' 05 2nd PIN mismatch); the end of the log; 320 pages for the sync's transaction records.
        Pages(65) = MakePage(&H40, 6, 0, {0, 0, 0, 0, 6, &H6A, &H40, &H42, &HF, 0, 4, &H2, 30, &H2, 4, &H25, 2, 1}, 18)
        Pages(66) = MakePage(30, 6, 0, Nothing)
        For i As Integer = 67 To 386
            Pages(i) = MakePage(4, 6, 0, Nothing)
        Next
        Clock = CUInt((DateTime.UtcNow - #1/1/2000#).TotalSeconds)
        pty = New IO.FileStream(ptyPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 1)
        ptyOut = New IO.FileStream(ptyPath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
        commAlive = True
        Dim reader As New Threading.Thread(AddressOf readPty) With {.IsBackground = True}
        reader.Start()
        Dim answerer As New Threading.Thread(AddressOf answer) With {.IsBackground = True}
        answerer.Start()
    End Sub

    ''' <summary>The temperature the lock reads: kelvin x 100, from the raw count through the factors.</summary>
    Public ReadOnly Property K100 As Integer
        Get
            Return ((Raw * Scale + (Raw * Raw \ 65536) * Square) \ 65536) + Base
        End Get
    End Property

    Private Shared Function MakePage(blockType As Byte, writeCount As UInteger, param1 As Byte, dat As Byte(), Optional iparam As Integer = 0) As Byte()
        Dim p(527) As Byte
        If dat IsNot Nothing Then Array.Copy(dat, p, dat.Length)
        p(512) = blockType
        putUI(p, 516, iparam)
        putL(p, 520, writeCount)
        p(524) = param1
        Return p
    End Function

    Public Overrides Sub rawSend(dat() As Byte, ofs As Integer, len As Integer)
        ptyOut.Write(dat, ofs, len)
        ptyOut.Flush()
    End Sub

    Private Sub readPty()
        Dim buf(255) As Byte
        Try
            Do
                Dim n As Integer = pty.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                For i As Integer = 0 To n - 1
                    inputData(inputStuff) = buf(i)
                    inputStuff = (inputStuff + 1) Mod inputSize
                Next
                While inputFetch <> inputStuff
                    poll_data()
                End While
            Loop
        Catch ex As Exception ' the pseudo-terminal closed or went away
        End Try
    End Sub

    Private Sub answer()
        While commAlive
            Dim p As Byte() = tryGetPacket(1000)
            If p Is Nothing OrElse p.Length < 4 Then Continue While
            Dim key As String = BitConverter.ToString(p)
            Dim bytes As Byte() = done.FirstOrDefault(Function(d) d.Key = key).Value
            If bytes Is Nothing Then
                Dim r As Byte() = reply(p)
                r(1) = p(1) Or &H80
                r(2) = p(2)
                r(3) = CByte(r.Length)
                bytes = modCommMisc.arrToPacket(r, 0)
                done.Enqueue(New KeyValuePair(Of String, Byte())(key, bytes))
                If done.Count > 8 Then done.Dequeue()
                If p(1) = Late Then
                    Late = -1
                    Threading.Thread.Sleep(2000)
                End If
            End If
            rawSend(bytes, 0, bytes.Length)
        End While
    End Sub

    ''' <summary>The reply to one command, its header left for answer to fill.</summary>
    Private Function reply(p As Byte()) As Byte()
        Dim r As Byte()
        Select Case p(1)
            Case 0 ' sync and ping: echoed
                r = CType(p.Clone, Byte())
            Case 1 ' serial number and version
                r = New Byte(11 + Version.Length) {}
                Array.Copy(SN, 0, r, 4, 8)
                Encoding.ASCII.GetBytes(Version, 0, Version.Length, r, 12)
            Case 2 ' login: a challenge that three rounds under the key (all &HFF, no password yet) turn into the serial; then any answer is taken
                r = New Byte(If(p(3) = 4, 19, 3)) {}
                If p(3) = 4 Then
                    Dim key As Byte() = Enumerable.Repeat(CByte(&HFF), 16).ToArray
                    Array.Copy(SN, 0, r, 12, 8)
                    For cycle As Integer = 1 To 3
                        skipjack_decrypt(r, 4, key, 0)
                        skipjack_decrypt(r, 8, key, 6)
                        skipjack_decrypt(r, 12, key, 1)
                    Next
                End If
            Case &H3F ' memory format
                r = New Byte(3 + Format.Length * 2) {}
                For i As Integer = 0 To Format.Length - 1
                    putUI(r, 4 + i * 2, Format(i))
                Next
            Case &H22 ' write count and change seed
                r = New Byte(11) {}
                putL(r, 4, Revision)
                putL(r, 8, ChangeSeed)
            Case &H20
                r = If(p(3) = 10, blockMap(getUI(p, 4), getUL(p, 6)), subMap(getUI(p, 4)))
            Case &H21 ' 176 bytes of a page
                r = New Byte(183) {}
                Array.Copy(p, 4, r, 4, 4)
                Array.Copy(Pages(getUI(p, 4)), getUI(p, 6), r, 8, 176)
            Case &H7D ' status: flags a and c, 21, 18 and 25 degrees, ajar 0, battery 3
                r = New Byte(21) {}
                putUI(r, 6, 5) : putUI(r, 8, 21) : putUI(r, 10, 18) : putUI(r, 12, 25) : r(16) = 3
            Case &H7F ' fast mode: the mode echoed
                r = New Byte(4) {}
                r(4) = p(4)
            Case &H8 ' clock, most significant byte first
                r = New Byte(7) {}
                putL(r, 4, Clock)
                Array.Reverse(r, 4, 4)
            Case &H48
                Array.Reverse(p, 4, 4)
                Clock = getUL(p, 4)
                r = New Byte(3) {}
            Case &H50, &H51 ' page data at an offset; &H50 starts the page
                If p(1) = &H50 Then writing = New Byte(527) {}
                Array.Copy(p, 6, writing, getUI(p, 4), p(3) - 6)
                r = New Byte(3) {}
            Case &H52 ' the page's trailer: now (1) or at validation (2); a page without data, or a short one, is zapped
                Dim pg As Byte() = MakePage(&HFF, 0, 0, Nothing)
                If p(3) = 20 AndAlso writing IsNot Nothing Then
                    pg = writing
                    Array.Copy(p, 6, pg, 512, 13)
                End If
                writing = Nothing
                If p(3) = 20 AndAlso p(19) = 2 Then pending(getUI(p, 4)) = pg Else Pages(getUI(p, 4)) = pg
                r = New Byte(3) {}
            Case &H53 ' validate: the transaction's pages go in, the write count moves on
                For Each kv In pending
                    Pages(kv.Key) = kv.Value
                Next
                pending.Clear()
                Revision += 1UI
                r = New Byte(3) {}
            Case &H23 ' temperature: kelvin x 100 at 10, the raw count at 14
                r = New Byte(15) {}
                putUI(r, 10, K100) : putUI(r, 14, Raw)
            Case &H63 ' new calibration factors
                Base = getUI(p, 4) : Scale = getUI(p, 6) : Square = getUI(p, 8)
                r = New Byte(3) {}
            Case Else
                r = New Byte(3) {}
        End Select
        Return r
    End Function

    ''' <summary>Two bits a page for 512 pages from base: 0 unchanged since baseline, 1 changed, 2 free; and the sum of
    ''' writeCount and blockType over the unchanged pages.</summary>
    Private Function blockMap(base As Integer, baseline As UInteger) As Byte()
        Dim r(137) As Byte
        putUI(r, 4, base)
        Dim sum As Long
        For i As Integer = 0 To 511
            Dim pg As Byte() = Pages(base + i)
            Dim state As Integer = 1
            If pg(512) >= &H80 Then
                state = 2
            ElseIf baseline <> 0 AndAlso getUL(pg, 520) < baseline Then
                state = 0
                sum += getUL(pg, 520) + pg(512)
            End If
            r(10 + i \ 4) = r(10 + i \ 4) Or CByte(state << (2 * (i Mod 4)))
        Next
        putL(r, 6, sum And &HFFFFFFFFL)
        Return r
    End Function

    ''' <summary>blockType and writeCount of 32 pages from base.</summary>
    Private Function subMap(base As Integer) As Byte()
        Dim r(165) As Byte
        For i As Integer = 0 To 31
            r(6 + i * 5) = Pages(base + i)(512)
            Array.Copy(Pages(base + i), 520, r, 7 + i * 5, 4)
        Next
        Return r
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        commAlive = False
        pty.Dispose()
        ptyOut.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
