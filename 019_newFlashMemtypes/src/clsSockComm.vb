Imports System.Threading
Imports System.Net.Sockets
Imports ZenteBex

' Represents one "interface" like Com2 or USB.
Friend MustInherit Class clsComm
	Implements IDisposable

	Public Class packetLogItem ' DON'T MESS with this class declaration without hunting out all instances and re-generating!!
		Public dat() As Byte
		Public packMode As Integer
		Public msg2 As String

		Sub New()
		End Sub
		Sub New(ByVal msg As String)
			If msg IsNot Nothing Then
				msg2 = msg
				packMode = 3
				' Lays text out like a packet: text from index 4, total length in byte 3. packMode
				' 3 marks a text entry.
				ReDim dat(msg.Length + 3)
				For ct1 = 0 To msg.Length - 1
					dat(4 + ct1) = byt(Asc(msg(ct1)))
				Next
				dat(3) = byt(msg.Length + 4)
			End If
		End Sub
		Public Overrides Function ToString() As String
			' called to act as the "message" part of a log line.
			If msg2 Is Nothing Then
				If dat Is Nothing Then
					Return "NULL"
				Else
					msg2 = hexArr(dat)
				End If
			End If
			Return msg2

		End Function
	End Class
	Public Const boostTimeoutIfBelow = 15000
	Public Const boostTimeoutScale = 3
	Public Overridable ReadOnly Property maxStreaming As Integer
		Get
			Return 3 ' pipe/socket is smooth, 3 is fine
		End Get
	End Property

	Public packetLogQueue As New clsQueue(Of packetLogItem)

	Public Shared autoOpenPacketWindows As Integer = 0 ' temp counter. Increment from here then opening for new connection will open the window, decrement, and prevent future connections from opening window until counter incremented once more.

	Public mySockStat As Integer
	Public commStat As String = New String("."c, 0)
	Public packetRxStuff, packetRxFetch, packetSeq As Integer
	Public commAlive As Boolean
	Public Const packetSize = 256
	Protected th As Thread
	Protected Const inputSize = 4096
	Protected inputData(inputSize - 1) As Byte
	Public Shared zombieSocketQueue As New clsQueue(Of System.Net.Sockets.Socket)
	Public Shared zombiesocketqueuerdr As New clsQueue(Of System.Net.Sockets.Socket).reader(zombieSocketQueue)
	Protected inputFetch, inputStuff As Integer
	Const numPackets = 16 ' The system data ends are fast but not instant, so the receiving thread, client of rawSend() or similar, and ourselves will each have a current packet we're working on!
	Dim packetReady As New Semaphore(0, numPackets) ' prevent more than numPackets into the reader.
	Dim packetsRx(numPackets - 1)() As Byte
	Dim packetState, packetLen As Integer
	Dim newPacket(packetSize) As Byte, newQuint(4) As Byte
	Public heardFC, heard1C As Boolean
	Public heardBootSeq As Integer
	Public heardAnything As Boolean
	Dim recentRaw(511) As Byte, recentRawCount As Integer

	Protected _commType As String

	Public Sub logPacket(ByVal dat() As Byte, ByVal ofs As Integer, ByVal isRx As Boolean)
		Dim pli As New packetLogItem
		' Byte 3 at ofs gives the packet length. The copy is that many bytes, into an array one
		' element longer.
		pli.dat = New Byte(dat(ofs + 3)) {}
		pli.packMode = CInt(isRx)
		Array.Copy(dat, ofs, pli.dat, 0, dat(ofs + 3))
		packetLogQueue.write(pli)
	End Sub
	Public Overridable Sub requestClose()
	End Sub
	Public Overridable ReadOnly Property shutdownRequested As Boolean
		Get
			Return False
		End Get
	End Property
	Public Overridable ReadOnly Property autostart As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property commType As String
		Get
			' if alive, returns COM2, COM3, USB, SOCKET. Else (if not alive), will always return DEAD.
			If commAlive Then
				Return _commType
			Else
				' Any non-alive state reports DEAD whatever _commType holds.
				Return "DEAD"
			End If
		End Get
	End Property
	Public Overridable Sub shutDown()
		commAlive = False
	End Sub
	Public MustOverride Sub rawSend(ByVal dat() As Byte, ByVal ofs As Integer, ByVal len As Integer)

	Private pktWindowDejavu As Boolean
	Public Sub openNewPktWindow()
		Dim pktWin As New frmPacketLog("Auto Packet Monitor", Me)
		pktWin.Show()
	End Sub
	''' <summary>
	''' Runs at most once per instance. The loop decrements the shared counter only while it is
	''' positive; ct &gt; 0 means this connection claimed one window.
	''' </summary>
	Public Sub openPktWindowIfNeeded()
		If pktWindowDejavu Then Return ' already done this.
		pktWindowDejavu = True
		If autoOpenPacketWindows > 0 Then
			Dim ct As Integer
			Do
				ct = autoOpenPacketWindows
				If ct <= 0 Then Exit Do
			Loop Until Interlocked.CompareExchange(autoOpenPacketWindows, ct - 1, ct) = ct

			If ct > 0 Then
				frmStart.theFrmStart.Invoke(New Action(AddressOf openNewPktWindow))
				' If we didn't actually decrement it, (to zero, because parallel loads) then ct wouldn't be > 0
				Return
			End If
		End If
	End Sub
	Public Sub sendData(ByVal dat() As Byte, ByVal ofs As Integer, ByVal len As Integer)
		openPktWindowIfNeeded()
		rawSend(dat, ofs, len)
	End Sub
	Public Sub sendPacket(ByVal pkt() As Byte, ByVal ofs As Integer)
		' Prepares/updates part of packet: packet sequence number (pkt(2)) then send stuff using rawSend() after quintuple-byte encoding and checksumming.
		openPktWindowIfNeeded()
		' Byte 2 carries the sequence number, wrapping 255 → 0. It is set before logging so the
		' log shows the number sent.
		pkt(2) = byt(packetSeq)
		packetSeq = (packetSeq + 1) And 255
		logPacket(pkt, ofs, False)
		Dim pktBytes() As Byte = modCommMisc.arrToPacket(pkt, ofs)
		rawSend(pktBytes, 0, pktBytes.Length)

	End Sub
	Public Function getData(ByVal dat() As Byte, ByVal max As Integer, ByVal offs As Integer) As Integer
		' Used internally. Zero returned immediately if no data waiting.
		Const size = inputSize
		Dim getCt, ct1 As Integer
		ct1 = inputStuff
		' Returns only the contiguous run up to the end of the ring; a wrapped remainder needs
		' another call. Example: fetch 4000, stuff 100 → 96 bytes, then fetch becomes 0.
		If ct1 >= inputFetch Then getCt = ct1 - inputFetch Else getCt = size - inputFetch
		If getCt > max Then getCt = max
		Array.Copy(inputData, inputFetch, dat, offs, getCt)
		inputFetch = (inputFetch + getCt) Mod size
		Return getCt
	End Function
	Public Function tryGetPacket(ByVal timeOut As Integer, ByVal exitOnBootSeq As Boolean) As Byte()
		' returns null if no packet arrived. Returns zero-length array at successive calls, when sequence of ([23 24]|[fd ff]) detected, if requested.
		Dim mybuf() As Byte
		' Short timeouts are tripled, capped at 15000 ms. Example: 2000 → 6000, 5000 → 15000;
		' 15000 or more is left alone.
		If timeOut < boostTimeoutIfBelow Then
			timeOut *= boostTimeoutScale
			If timeOut > boostTimeoutIfBelow Then timeOut = boostTimeoutIfBelow
		End If
		If commAlive = False Then Return Nothing
		If packetReady.WaitOne(timeOut, False) Then
			' some packets were waiting. Go get one.
			If packetRxStuff > packetRxFetch Then
				mybuf = packetsRx(packetRxFetch Mod numPackets)
				logPacket(mybuf, 0, True)
				' The slot is read before the fetch index moves, so the receive side cannot reuse
				' it while it is copied.
				packetRxFetch += 1 ' less chance of race condition if waiting thread gets switched out 
				Return mybuf
			Else
				showErrMsg("Semaphore trigger without packet report")
				Return Nothing
			End If
		ElseIf exitOnBootSeq And heardBootSeq >= 8 Then
			heardBootSeq = 0
			Return New Byte() {}
		Else
			Return Nothing
		End If
	End Function
	Public Function tryGetPacket(ByVal timeout As Integer) As Byte()
		Return tryGetPacket(timeout, False)
	End Function
	Public Function tryGetPacket() As Byte()
		Return tryGetPacket(5000)
	End Function
	Public Function getPacket(ByVal timeout As Integer) As Byte()
		' returns the packet, or throws an error, rather than returning null.
		Dim oneP As Byte() = tryGetPacket(timeout)
		If oneP Is Nothing Then Throw New modExceptions.jxCommErr("Packet timeout (requested duration " & timeout & "ms)")
		Return oneP

	End Function
	Public Function getPacket() As Byte()
		Return getPacket(5000)
	End Function

	Public Sub log_partial_raw(ByVal keepNext As Boolean)
		If recentRawCount > 0 Then
			' keepNext carries the newest byte, the start byte just seen, into slot 0 for the next
			' line.
			If keepNext Then recentRawCount -= 1
			Dim msg2 As New Text.StringBuilder("Raw:")
			For ct1 = 0 To recentRawCount - 1
				Dim bt1 As Byte = recentRaw(ct1)
				If bt1 >= &HB0 AndAlso bt1 < &HE0 Then msg2.Append(" ")
				msg2.Append(hex2(bt1))
			Next
			Dim pli As New packetLogItem(msg2.ToString)
			packetLogQueue.write(pli)
			recentRaw(0) = recentRaw(recentRawCount)
			recentRawCount = If(keepNext, 1, 0) ' sometimes keep one byte behind, to continue the next incoming packet
		End If
	End Sub
	Public Sub cleanup_partial_raw()
		Try
			' Also runs during construction, when the log queue may not be usable; errors are
			' swallowed.
			log_partial_raw(False)
			Dim pli As New packetLogItem("-- END OF CONNECTION --")
			packetLogQueue.write(pli)
		Catch ex As Exception
			' Probably packetLogQueue was not initialized; this function was called while a clsComm was being set up.
		End Try
	End Sub
	Public Sub poll_data()
		Const maxStuff = 1024 ' or less
		Dim rxBuf(maxStuff) As Byte, rxAvail, rxPtr As Integer
		Dim rxCh As Byte
		rxAvail = getData(rxBuf, maxStuff, 0)
		If rxAvail <= 0 Then Return
		heardAnything = True
		Do While rxPtr < rxAvail
			rxCh = rxBuf(rxPtr)
			rxPtr += 1
			' For debugging, log raw data
			' Should probably fire a background task-queue op and event handler for packet incoming... but ach, KISS principle will be better at first.
			If recentRawCount < recentRaw.Length Then
				recentRaw(recentRawCount) = rxCh
				recentRawCount += 1
			End If
			' Counts bytes alternating between the pair 23/FD (even count) and 24/FF (odd count);
			' any other byte resets it. Eight in a row, e.g. 23 24 23 24 23 24 23 24, lets
			' tryGetPacket return an empty array.
			If rxCh = &H23 + (heardBootSeq And 1) OrElse rxCh = &HFD + &H2 * (heardBootSeq And 1) Then heardBootSeq += 1 Else heardBootSeq = 0
			If rxCh = &H1C Then heard1C = True
			If packetState = 6 Then
				If rxCh = &HFF Then
					' End of packet 
					newPacket(3) = byt(packetLen)
					Dim w1 As Integer = packetRxStuff Mod numPackets
					ReDim packetsRx(w1)(newPacket(3) - 1)
					Array.Copy(newPacket, 0, packetsRx(w1), 0, newPacket(3))
					packetRxStuff += 1
					packetReady.Release()
					packetState = 0 : packetLen = 0 ' no longer needed... but FM won't clear

				Else
					If packetLen < packetSize Then
						' should always be true. But just in case there's a glitch for one reverb, we don't want to overrun the buffer.
						newPacket(packetLen) = rxCh
						packetLen += 1
					End If
				End If
			ElseIf rxCh >= &HA0 Then
				If rxCh >= &HF8 Then
					If rxCh = &HFC Then heardFC = True
				ElseIf rxCh >= &HB0 AndAlso rxCh < &HE0 Then
					' B0-DF start packet (176-223 decimal)
					newQuint(0) = rxCh
					' A B0-BF start flushes the raw log if anything came before it. A continuation
					' start flushes only after 60 bytes, so one packet tends to stay on one log
					' line. The start byte itself is kept.
					If recentRawCount > If(rxCh < &HC0, 1, 60) Then log_partial_raw(True)

					If rxCh < &HC0 Then
						packetState = 1 : packetLen = 0
					Else
						' A continuation start byte is honoured only between quints with data
						' already collected; otherwise the partial packet is discarded.
						If packetState = 0 AndAlso packetLen > 0 Then packetState = 1 Else packetState = 0 : packetLen = 0
					End If
				ElseIf rxCh = &HEF And packetState = 0 And packetLen > 0 And packetLen <= 252 Then
					newPacket(packetLen) = &HFF
					newPacket(packetLen + 1) = &HFF
					newPacket(packetLen + 2) = &HFF
					newPacket(packetLen + 3) = &HFF
					packetLen += 4
				ElseIf rxCh = &HE0 And packetState = 0 And packetLen > 0 And packetLen <= 252 Then
					newPacket(packetLen) = &H0
					newPacket(packetLen + 1) = &H0
					newPacket(packetLen + 2) = &H0
					newPacket(packetLen + 3) = &H0
					packetLen += 4
				ElseIf rxCh = &HA8 Then ' should never happen
					' Raw mode: bytes from index 4 are stored as-is until FF, then byte 3 is set
					' to the collected length.
					packetLen = 4
					Array.Clear(newPacket, 0, newPacket.Length)
					packetState = 6
				Else
					packetState = 0
				End If
			ElseIf rxCh >= &H20 Then
				' A9-BF and 20-7F should be rendered to 00-5F
				If packetState > 0 Then
					' Bytes 20-9F lose 0x20 to become 00-7F; bits 0-3 of the start byte restore
					' the high bit of data bytes 1-4. Example: start B5 then 41 → 21 | 80 = A1.
					newQuint(packetState) = CByte(rxCh - &H20)
					packetState += 1
					If packetState = 5 Then
						packetState = 0
						If (newQuint(0) And 1) > 0 Then newQuint(1) = newQuint(1) Or &H80
						If (newQuint(0) And 2) > 0 Then newQuint(2) = newQuint(2) Or &H80
						If (newQuint(0) And 4) > 0 Then newQuint(3) = newQuint(3) Or &H80
						If (newQuint(0) And 8) > 0 Then newQuint(4) = newQuint(4) Or &H80
						' A start byte of B0-BF begins a new packet; C0-CF continues it; D0-DF
						' ends it once these four bytes are stored.
						If newQuint(0) < &HC0 Then packetLen = 0 ' delete data from start of this packet
						If packetLen < packetSize Then
							Array.Copy(newQuint, 1, newPacket, packetLen, 4)
							packetLen += 4
							' Byte 3 is the packet length. A 4-byte packet fits in one quint, so
							' its start byte is moved up by 0x20 (e.g. B0 → D0) to finish it here.
							If newPacket(3) = 4 And packetLen = 4 Then newQuint(0) += &H20 ' Packet too small, change di to match what we do have, and allow non-ACK'ing. Actual contents of 2,3 (sequence..) don't matter in this calculation. 
							If newQuint(0) >= &HD0 Then
								' I believe we need a full 5 bytes to return a value to the calling code.
								log_partial_raw(False)
								' At most 15 packets wait in the 16-slot ring. Beyond that a
								' packet is dropped without a log line, which keeps the semaphore
								' under its maximum of 16.
								If packetLen >= newPacket(3) AndAlso packetRxStuff - packetRxFetch < 15 Then
									' WE GOT IT.
									Dim pktLenMin As Integer = newPacket(3)
									If pktLenMin >= 4 Then
										If packetLen = 8 OrElse (newPacket(3) >= packetLen - 3) Then ' Both of these first two options should only occur when crash-restart in progress, such as for an ADMIN,RESET. Otherwise it's impossible.
											Dim sm As Integer = 0
											For ct1 = 0 To pktLenMin - 1 ' We'll disregard any stuff 9, A, B which are allowed characters at the end (bits from 5th setting high)
												sm += newPacket(ct1)
											Next
											' Valid packets sum to 0xFF mod 256 over their first
											' length bytes. Example: a total of 0x2FF passes,
											' 0x300 does not.
											If (sm And &HFF) <> &HFF Then
												GoTo dropPacket
											End If
											Dim wod2 As Integer = packetRxStuff Mod numPackets
											ReDim packetsRx(wod2)(newPacket(3) - 1)
											Array.Copy(newPacket, 0, packetsRx(wod2), 0, newPacket(3))
											packetRxStuff += 1
											packetReady.Release()
											GoTo dropPacket
										End If
									End If
									clsAppLogging.LogToFile("Received packet with bad length byte: " & hexArr(newPacket, 0, packetLen), clsAppLogging.SOURCE_APP.CRITERR)

								End If
dropPacket:
								packetLen = 0
							End If
						Else
							packetLen = 0 ' We must be in an error state! Ignore it, I guess..
						End If
						packetState = 0
					End If

				End If
			ElseIf rxCh <> &H0 And rxCh <> &H11 And rxCh <> &H13 Then
				packetState = 0
			Else
				' ignore these control bytes.
			End If
			' Stops one log line growing without bound when no packet start arrives.
			If recentRawCount > 80 Then log_partial_raw(False)

		Loop
	End Sub
	Public Sub serCommThread()
		' moved into clsSerComm.
	End Sub
	Public Sub sockCommThread()
		' SOCKET COMMS. Assume Com2 is already in DTR asserted 250000 baud, mode -1 (whatever mode is) 

	End Sub
	Public Sub usbCommThread()
		' USB COMMS. First USB connection found gets to be my slave..
	End Sub

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not disposedValue Then
			If disposing Then
				' dispose managed state (managed objects).
				shutDown()
			End If

		End If
		Me.disposedValue = True
	End Sub
	Protected Sub New()
		'the system will call AddressOf newSerComm to attempt to create new system comms for each port it detects, over time.
		clsCleanup.mainCleaner.addThing(Me)
	End Sub
#Region " IDisposable Support "
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' IDisposable
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
Friend Class clsSockComm
	Inherits clsComm
	Public mySock As Socket
	Public Overrides ReadOnly Property maxStreaming As Integer
		Get
			Return 5
		End Get
	End Property
	Public Overrides Sub rawSend(ByVal dat() As Byte, ByVal ofs As Integer, ByVal len As Integer)
		' Data sent while unconnected is discarded without error.
		If mySock Is Nothing OrElse mySock.Connected = False Then Return
		mySock.Send(dat, ofs, len, SocketFlags.None)
	End Sub
	Public Overrides Sub shutDown()
		If mySock IsNot Nothing Then
			Try
				mySock.Close()
				mySock = Nothing
			Catch
			End Try
		End If
		commAlive = False
	End Sub
	Public Sub backgroundProc()
		commAlive = True
		_commType = "SOCK setup"
		Do
			If mySock Is Nothing Then mySock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
			mySockStat = 1 ' ready to connect
			If commAlive = False Or sysAlive = False Then mySockStat = -2 : Exit Do

			Try
				mySock.Connect("127.0.0.1", 15997)
				mySockStat = 2
			Catch ex As Exception
				' Connection refused or failed: wait a second, then the outer loop retries with
				' mySockStat still 1.
				System.Threading.Thread.Sleep(1000)
			End Try
			_commType = "SOCKET"
			If mySockStat = 2 Then
				' SOCKET IS CONNECTED
				' CONTINUALLY MONITOR RECEIVE USING mySock.Available
				Dim ct1 As Integer ' amount of spare room: # bytes to fetch.
				Try
					Do
						If commAlive = False Or sysAlive = False Then Exit Do
						' Free space keeps a one-byte gap so stuff never catches up with fetch,
						' since equal indexes mean empty. Example: fetch 0, stuff 4000 → 95 bytes;
						' fetch 10, stuff 5 → 4 bytes.
						If inputFetch > inputStuff Then ct1 = inputFetch - inputStuff - 1 Else If inputFetch = 0 Then ct1 = inputSize - inputStuff - 1 Else ct1 = inputSize - inputStuff ' Gap 2 because must always have at least 1 spare byte padding between.
						If ct1 > 0 Then
							' A one-second poll means commAlive and sysAlive are rechecked at
							' least once per second.
							If mySock.Poll(1000000, SelectMode.SelectRead) Then
								If mySock Is Nothing Then
									' connection closed by disposal while waiting for data...
									Exit Do
								End If
								ct1 = mySock.Receive(inputData, inputStuff, ct1, SocketFlags.None) ' returns 0 if socket shutting down.
								If ct1 = 0 Then
									' Peer closed the connection: drop this socket so the outer loop reconnects.
									Dim closedSock As Socket = mySock
									If closedSock IsNot Nothing Then closedSock.Close()
									mySock = Nothing
									Exit Do
								End If
								inputStuff = (inputStuff + ct1) Mod inputSize
								poll_data()
							End If
						Else
							' sit and wait for processing code to empty buffer space. Give the player thread a chance to establish as well. Only happens if 8000 lines not handled by something circular buffer sized!
							mySockStat = 3
							System.Threading.Thread.Sleep(100)
							mySockStat = 2
						End If
					Loop
				Catch ex As SocketException
					' Drops the failed socket so the outer loop creates a fresh one and
					' reconnects.
					Dim failedSock As Socket = mySock
					If failedSock IsNot Nothing Then failedSock.Close()
					mySock = Nothing
				Catch ex As Exception
					' Other errors are rethrown only while running; during shutdown they end the
					' thread quietly.
					If commAlive And sysAlive Then Throw
				End Try
			End If
		Loop
		cleanup_partial_raw()
	End Sub
	Public Shared Function newSockComm() As clsSockComm
		' returns the clsSockComm class, OR throws an error! Poll this and watch for errors. If successful, stores the polling thread's background thread execution into the clsSockComm class and returns this class instance which starts coming alive - should see mySockStat going to 1.
		Dim newClsSock As New clsSockComm
		newClsSock.th = New Thread(AddressOf newClsSock.backgroundProc)
		newClsSock.th.IsBackground = True
		' Set before the thread starts, so backgroundProc's first check does not exit at once.
		newClsSock.commAlive = True ' main on/off
		newClsSock.th.Name = "SockComm: " & newClsSock.commStat
		newClsSock.th.Start()
		Return newClsSock
	End Function
End Class
