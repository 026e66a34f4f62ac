' Three transports, a socket, a serial port and a USB device, feed received bytes into the ring
' buffer inherited from clsComm and send bytes out through rawSend. Each factory fills in fields,
' marks the link alive and starts a background thread running backgroundProc. That thread copies
' incoming bytes into inputData at inputStuff, advances inputStuff modulo inputSize, then calls
' poll_data, which consumes data by moving inputFetch. The loop exits when commAlive or sysAlive
' drops, or when the device or socket goes away. It then releases the transport and calls
' cleanup_partial_raw.
Imports lvCSU
Imports lvSysParamUtil
Imports System.Threading
Imports System.IO.Ports
Imports System.Net.Sockets

''' <summary>
''' Wraps an already connected socket; names beginning "USB-" or "USB150-" change the type label,
''' close requests, 1C handling and autostart.
''' </summary>
Friend Class clsRevSockComm
    Inherits clsComm

    ''' <summary>
    ''' Running byte counts for received and sent data, reported in the exit message of
    ''' backgroundProc.
    ''' </summary>
    Public totalRx As Long
    Public totalTx As Long
    Public mySock As Socket ' shared between recvThread and Send method, don't dispose in the latter
    Public mySockName As String
    ''' <summary>
    ''' Set by requestClose and acted on by the receive loop, which calls shutDown on its next pass,
    ''' at most about one Poll timeout later.
    ''' </summary>
    Dim closeRequested As Boolean

    Public Overrides Sub requestClose()
        ' Close requests are ignored for "USB-" names, so such a link stays up until its socket
        ' disconnects or commAlive or sysAlive is cleared.
        If mySockName.Substring(0, 4) = "USB-" Then Return 'this is a USB dev file, to be closed somewhere else
        closeRequested = True
    End Sub

    Public Overrides Sub rawSend(dat() As Byte, ofs As Integer, len As Integer)
        ' Data is dropped without error when the socket is missing or disconnected; totalTx counts
        ' only bytes handed to Send.
        If mySock IsNot Nothing AndAlso mySock.Connected Then
            mySock.Send(dat, ofs, len, SocketFlags.None)
            totalTx += len
        End If
    End Sub

    Public Overrides Sub shutDown()
        If mySock IsNot Nothing Then
            ' USB links close the socket at once and ignore any error from Close.
            If commType.Contains("USB") Then
                Try
                    mySock.Close()
                    mySock = Nothing
                Catch
                End Try
            Else
                ' Other sockets are handed to zombieSocketQueue instead of being closed here.
                zombieSocketQueue.write(mySock)
                mySock = Nothing
            End If
        End If
        ' Clearing commAlive makes the receive loop exit at its next check.
        commAlive = False
    End Sub

    Public Sub backgroundProc()
        Dim count As Integer
        Dim rs As Socket
        commAlive = True
        showMsg("Background socket takeover " & mySockName)
        Try
            ' Works on a local copy that is re-read from mySock on each pass, so a shutDown that
            ' sets mySock to Nothing is seen as rs being Nothing, or by the check after Poll.
            rs = mySock
            If rs Is Nothing OrElse rs.RemoteEndPoint Is Nothing Then
                showErrMsg("My socket disappeared!" & mySockName)
                Exit Try
            End If
            _commType = "IP:" & rs.RemoteEndPoint.ToString
            ' USB links keep their own name as the type label instead of the remote endpoint.
            If mySockName.Substring(0, 4) = "USB-" OrElse mySockName.StartsWith("USB150-", System.StringComparison.Ordinal) Then
                _commType = mySockName
            End If
            While True
                rs = mySock 'check for change
                If closeRequested Then
                    shutDown()
                End If
                ' A 1C termination is ignored for "USB-" names.
                If heard1C AndAlso mySockName.Substring(0, 4) <> "USB-" Then
                    showMsg("Remote termination 1C *" & mySockName)
                    mySockStat = -3
                    Exit While
                ElseIf (Not commAlive) Or (Not sysAlive) Or rs Is Nothing OrElse (Not rs.Connected) Then
                    mySockStat = -3
                    Exit While
                End If
                ' Free space up to the end of the buffer, keeping one slot empty so a full buffer
                ' never looks empty. With size 1000 and stuff 990: fetch 500 gives 10 and stuff
                ' wraps to 0; fetch 0 gives 9, so stuff stops at 999 instead of landing on fetch.
                If inputFetch > inputStuff Then
                    count = inputFetch - inputStuff - 1
                ElseIf inputFetch = 0 Then
                    count = inputSize - inputStuff - 1
                Else
                    count = inputSize - inputStuff
                End If
                If count > 0 Then
                    ' The timeout is in microseconds, so the loop wakes at least once a second to
                    ' recheck the close flags.
                    If rs.Poll(1000000, SelectMode.SelectRead) Then
                        If mySock Is Nothing Then Exit While
                        count = rs.Receive(inputData, inputStuff, count, SocketFlags.None)
                        ' Zero bytes after a readable Poll means the peer closed the connection.
                        If count = 0 Then
                            mySockStat = -2
                            Exit While
                        End If
                        totalRx += count
                        inputStuff = (inputStuff + count) Mod inputSize
                        poll_data()
                    End If
                Else
                    ' Buffer full: mySockStat 3 marks the wait for poll_data to free space.
                    mySockStat = 3
                    Thread.Sleep(100)
                    mySockStat = 2
                End If
            End While
        Catch e As SocketException
            ' After a socket error the socket is disposed here rather than queued.
            rs = mySock
            If rs IsNot Nothing Then rs.Dispose()
            mySock = Nothing
        Catch e As Exception
            ' Other errors are rethrown only while the link and system are still meant to be up;
            ' during shutdown they are swallowed.
            If commAlive And sysAlive Then
                Throw
            End If
        End Try
        showMsg("Background socket exit " & mySockName & "  (R/T=" & totalRx.ToString & "/" & totalTx.ToString & ")")
        Try
            rs = mySock
            If rs IsNot Nothing Then
                ' A socket that is still connected goes to zombieSocketQueue for a deferred close;
                ' a disconnected one is closed now.
                If rs.Connected Then
                    showMsg("Close deferred at " & AdjDateTime.AdjNow.ToString)
                    zombieSocketQueue.write(rs)
                Else
                    rs.Close()
                    showMsg("Socket closed at " & AdjDateTime.AdjNow.ToString)
                End If
                mySock = Nothing
            End If
        Catch e As Exception
            showErrMsg("Bks exception: " & e.ToString)
        End Try
        commAlive = False
        cleanup_partial_raw()
    End Sub

    ''' <summary>
    ''' Allocates a new instance of RevSockComm that is ready to use.
    ''' </summary>
    ''' <param name="theSock">The socket that will be passed in to be used for communicating.</param>
    Public Shared Function newRevSockComm(theSock As Socket, theSockName As String) As clsRevSockComm
        ' A null socket yields Nothing and no thread is started.
        If theSock Is Nothing Then
            Return Nothing
        Else
            Dim theRevSock As New clsRevSockComm
            theRevSock.mySock = theSock
            theRevSock.mySockName = theSockName
            theRevSock.th = New Thread(AddressOf theRevSock.backgroundProc)
            theRevSock.th.IsBackground = True
            theRevSock.th.Name = "RevSockComm: " & theRevSock.commStat
            ' commAlive is set before Start so the object reads as alive as soon as it is
            ' returned.
            theRevSock.commAlive = True
            theRevSock.th.Start()
            Return theRevSock
        End If
    End Function

    ''' <summary>
    ''' Non-USB links start automatically; USB names are excluded.
    ''' </summary>
    Public Overrides ReadOnly Property autostart As Boolean
        Get

            ' usb dev files will get started when they broadcast 
            Return mySockName.Substring(0, 4) <> "USB-" AndAlso
            Not mySockName.StartsWith("USB150-", System.StringComparison.Ordinal)
        End Get
    End Property
End Class

Friend Class clsSerComm
    Inherits clsComm
    Public mySerial As SerialPort
    ''' <summary>
    ''' Kept so it can be closed separately after the port in backgroundProc's cleanup.
    ''' </summary>
    Dim myBaseStream As IO.Stream
    Dim myPort As String
    Dim myBaud As Integer
    Dim myHandshake As Handshake
    ''' <summary>
    ''' 1 while Read runs, 2 while Close runs, otherwise 0; mySerWriting is 1 only during Write.
    ''' </summary>
    Dim mySerReading As Integer
    Dim mySerWriting As Integer
    Public Overrides Sub rawSend(dat() As Byte, ofs As Integer, len As Integer)
        ' Throws jxErr if the port is closed or the link or system is shutting down. Write
        ' failures are only reported, so callers see no exception for them.
        If mySerial IsNot Nothing AndAlso mySerial.IsOpen AndAlso commAlive AndAlso sysAlive Then
            mySerWriting = 1
            Try
                mySerial.Write(dat, ofs, len)
            Catch ex As Exception
                showErrMsg("Error on write")
            Finally
                mySerWriting = 0
            End Try
        Else
            Throw New modExceptions.jxErr("Port not open")
        End If
    End Sub

    Public Sub backgroundProc()
        Dim count As Integer
        Try
            commAlive = True
            _commType = myPort
            mySerial = New SerialPort(myPort, myBaud)
            mySerial.WriteBufferSize = 30000
            mySerial.Handshake = myHandshake
            ' Read blocks for at most one second, and its TimeoutException is swallowed below so
            ' the loop rechecks commAlive and sysAlive.
            mySerial.ReadTimeout = 1000
            mySerial.Open()
            myBaseStream = mySerial.BaseStream
            GC.SuppressFinalize(myBaseStream)
            GC.SuppressFinalize(mySerial)
        Catch ex As Exception
            showErrMsg("Error starting comm port " & myPort & ":" & ex.ToString)
            frmStart.holdoffNewUsbs()
        End Try
        Try
            While True
                mySockStat = 4
                If (Not commAlive) Or (Not sysAlive) Then Exit While
                ' Same free-space rule as the socket reader, with one slot kept empty.
                If inputFetch > inputStuff Then
                    count = inputFetch - inputStuff - 1
                ElseIf inputFetch = 0 Then
                    count = inputSize - inputStuff - 1
                Else
                    count = inputSize - inputStuff
                End If
                If count > 0 Then
                    Try
                        Try
                            mySerReading = 1
                            count = mySerial.Read(inputData, inputStuff, count)
                        Finally
                            mySerReading = 0
                        End Try
                        ' commStat shows the first byte of this chunk in hex and the offset where
                        ' it was stored.
                        commStat = "(" & hex2(inputData(inputStuff)) & "/" & inputStuff.ToString & ")"
                        inputStuff = (inputStuff + count) Mod inputSize
                        poll_data()
                    Catch te As TimeoutException
                    End Try
                Else
                    mySockStat = 5
                    Thread.Sleep(100)
                    mySockStat = 4
                End If
            End While
        Catch e As Exception
            If commAlive And sysAlive Then
                showErrMsg(e.ToString)
            End If
        Finally
            ' baseM records whether closing the port or its base stream failed; if so, a full
            ' garbage collection is forced afterwards.
            Dim baseM As Boolean = False
            commAlive = False
            Try
                showMsg("Closing " & myPort)
                Try
                    mySerReading = 2
                    mySerial.Close()
                Finally
                    mySerReading = 0
                End Try
                showMsg("Closed " & myPort)
            Catch ex As Exception
                showMsg("Oops while closing " & myPort)
                baseM = True
            Finally
                mySerial = Nothing
            End Try
            If myBaseStream IsNot Nothing Then
                Try
                    showMsg("Closing basestream " & myPort)
                    myBaseStream.Close()
                    showMsg("Closed basestream " & myPort)
                Catch ex As Exception
                    showMsg("Oops while closing basestream " & myPort)
                    baseM = True
                Finally
                    myBaseStream = Nothing
                End Try
            End If
            If baseM Then
                GC.Collect()
                showMsg("GC complete")
            End If
        End Try
        cleanup_partial_raw()
    End Sub

    ''' <summary>
    ''' Defaults are 115200 baud with no handshake; the port is opened on the new thread, not here.
    ''' </summary>
    Public Shared Function newSerComm(port As String, Optional baud As Integer = 115200, Optional handshake As Handshake = Handshake.None) As clsSerComm
        Dim serComm As New clsSerComm
        serComm.th = New Thread(AddressOf serComm.backgroundProc)
        serComm.th.IsBackground = True
        serComm.myPort = port
        serComm.myBaud = baud
        serComm.myHandshake = handshake
        serComm.commAlive = True
        serComm.th.Name = "SerComm: " & serComm.commStat
        serComm.th.Start()
        Return serComm
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Keeps the port reference taken before MyBase.Dispose runs and disposes that instance
        ' afterwards.
        Dim theSerial As SerialPort = mySerial
        MyBase.Dispose(disposing)
        If theSerial IsNot Nothing Then theSerial.Dispose()
    End Sub
End Class

Friend Class clsUsbComm
    Inherits clsComm

    Dim myUsb As jpUSB
    Public isOldDongle As Boolean
    Public Overrides ReadOnly Property shutdownRequested As Boolean
        Get
            ' Shutdown follows the form's disableUSB setting rather than state kept in this
            ' object.
            Return frmStart.theFrmStart.disableUSB
        End Get
    End Property

    Public Overrides ReadOnly Property maxStreaming As Integer
        Get
            Return 3
        End Get
    End Property

    Public Overrides Sub rawSend(dat() As Byte, ofs As Integer, len As Integer)
        ' Sends are silently dropped when no device slot is open.
        If myUsb IsNot Nothing AndAlso myUsb.liveSlot >= 0 Then
            myUsb.Send(dat, ofs, len)
        End If
    End Sub

    Public Sub backgroundProc()
        Dim count As Integer
        commAlive = True
        If isOldDongle Then
            _commType = "oldUSB" & myUsb.liveSlot.ToString
        Else
            _commType = "USB" & myUsb.liveSlot.ToString
        End If
        Try
            While True
                mySockStat = 4
                If (Not commAlive) Or (myUsb.liveSlot < 0) Then Exit While
                ' Counts all free space, including the part past the wrap, keeping one slot empty:
                ' size 1000, stuff 980 and fetch 100 give 119.
                If inputFetch > inputStuff Then
                    count = inputFetch - inputStuff - 1
                Else
                    count = inputSize - inputStuff + inputFetch - 1
                End If
                ' Receives only when at least 64 bytes are free.
                If count > 63 Then
                    If Not myUsb.Alive Then Exit While
                    Dim buffer() As Byte = myUsb.Receive(count)
                    If buffer IsNot Nothing Then
                        count = buffer.Length
                        ' A single zero byte is treated as no data.
                        If count = 1 And buffer(0) = 0 Then count = 0
                        If count > 0 Then
                            ' With stuff 980 and a 64-byte buffer, 20 bytes go to the end of
                            ' inputData and 44 to its start, leaving inputStuff at 44.
                            If count + inputStuff > inputSize Then
                                Array.Copy(buffer, 0, inputData, inputStuff, inputSize - inputStuff)
                                Array.Copy(buffer, inputSize - inputStuff, inputData, 0, count - inputSize + inputStuff)
                            Else
                                Array.Copy(buffer, 0, inputData, inputStuff, count)
                            End If
                            inputStuff = (inputStuff + count) Mod inputSize
                            poll_data()
                            commStat = "(" & inputFetch.ToString & "/" & inputStuff.ToString & ")"
                        End If
                    End If
                Else
                    mySockStat = 5
                    Thread.Sleep(100)
                    mySockStat = 4
                End If
            End While
        Catch
            'ignore exceptions while shutting down
        Finally
            ' Runs on every exit from the loop, including swallowed exceptions, so the device is
            ' released.
            mySockStat = 0
            myUsb.Dispose()
        End Try
        commAlive = False
        cleanup_partial_raw()
    End Sub

    Public Shared Function newUSBComm(port As Integer) As clsUsbComm
        Dim usbComm As New clsUsbComm
        usbComm.myUsb = New jpUSB
        ' Uses the first of slots 0 to 31 that opens live; if none does, Nothing is returned.
        For i As Integer = 0 To 31
            usbComm.myUsb.tryOpen(i)
            If usbComm.myUsb.liveSlot >= 0 Then Exit For
        Next
        If usbComm.myUsb.liveSlot < 0 Then Return Nothing
        Dim b(0) As Byte
        Dim frame() As Byte
        Dim ss As String
        b(0) = 160 ' ping request
        usbComm.myUsb.Send(b)
        Dim count As Integer = 0
        ' Reads 64-byte frames until one starts with 168. After 21 failed reads, the device and
        ' this object are disposed and Nothing is returned.
        While True 'the reset
            frame = usbComm.myUsb.Receive(64)
            If frame IsNot Nothing AndAlso frame(0) = 168 Then Exit While ' pinged OK
            count += 1
            If count > 20 Then
                usbComm.myUsb.Dispose()
                usbComm.Dispose()
                Return Nothing
            End If
        End While
        ss = ""
        ' The reply after its first byte is read as text, and the three characters following "JP"
        ' are taken as a version.
        For i As Integer = 1 To frame.Length - 1
            ss &= Chr(frame(i))
        Next
        Dim index As Integer = InStr(ss, "JP")
        usbComm.isOldDongle = True
        If index > 0 Then
            ' InStr is 1-based, so index + 1 as a 0-based offset skips "JP": in "xJP1.4", index is
            ' 2 and the version is "1.4".
            Dim ver As String = ss.Substring(index + 1, 3)
            ' A version that compares as a string at or above "1.3", or a reply containing the
            ' marker text, marks a newer dongle; otherwise isOldDongle stays True.
            If ver >= "1.3" OrElse ss.Contains("05/10/08") Then usbComm.isOldDongle = False
        End If
        usbComm.th = New Thread(AddressOf usbComm.backgroundProc)
        usbComm.th.IsBackground = True
        usbComm.commAlive = True
        usbComm.th.Name = "UsbComm: " & usbComm.commStat
        usbComm.th.Start()
        Return usbComm
    End Function

End Class
