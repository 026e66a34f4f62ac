''' <summary>
''' Serves one classic lock link: clsSyncMem takes a slot in clsLockConnInfo for it, and one
''' thread runs the classic sync (NewSyncForClassicLock) again and again while the link lives.
''' Its progress is curStat, which clsTcpConn sends to the client that holds the lock as "%I:".
''' </summary>
Friend Class clsLockProc
    Implements iClsLockProc

    ''' <summary>Set by a client's "P0" (and cleared by "P1"): the lock threads hold off.</summary>
    Public Shared masterDisable As Boolean

    Public mySyncMem As clsSyncMem
    Public pendingCommand As String
    Public statMsg As String
    Private _curStat As ctlNewLockConn.myStat
    Private myThread As Threading.Thread
    ''' <summary>What the clients ask of the locks: "*M0", "*M2" and "*Z:" from the client that holds this lock.</summary>
    Private ReadOnly requests As New clsQueue(Of clsServQueueInfo).reader(mainServQueue)

    Public ReadOnly Property curStat As ctlNewLockConn.myStat Implements iClsLockProc.curStat
        Get
            Return _curStat
        End Get
    End Property

    ''' <summary>Takes a classic lock link and starts its thread.</summary>
    Public Shared Sub StartMonitoredConnection(theComm As clsComm)
        If theComm Is Nothing Then Return
        Dim p As New clsLockProc
        p.mySyncMem = New clsSyncMem(p, theComm)
        p.myThread = New Threading.Thread(AddressOf p.run)
        p.myThread.IsBackground = True
        p.myThread.Name = "LockProc " & theComm.commType
        p.myThread.Start()
    End Sub

    Private Sub run()
        ThreadName = "Lock:" & mySyncMem.msMainCom.commType
        Try
            Dim nextCallIn As Integer
            While sysAlive AndAlso mySyncMem.msMainCom.commAlive
                nextCallIn = 0
                Dim asked As String = Nothing
                While requests.anyData()
                    Dim q As clsServQueueInfo = requests.read()
                    If q.messageType <> enumServQueueMsg.toLocks OrElse q.theLock <> mySyncMem.theLock Then Continue While
                    If q.msg = "*M0" OrElse q.msg = "*M2" Then asked = q.msg
                    If q.msg.StartsWith("*Z:") Then doCommand(q.msg.Substring(3))
                End While
                ' While the clients hold the polls off, the lock is synced only when a client asks (M2).
                If masterDisable AndAlso asked <> "*M2" Then
                    updateValues("DISABLED")
                Else
                    doClassicSync(Me, False, nextCallIn)
                End If
                ' A client waits for the answer to its mode request (LockView's SendModeRequest): M2 (update
                ' now) is answered once this sync has run, and the lock is back in mode 0.
                If asked = "*M2" Then mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, mySyncMem.theLock, "%M:2"))
                If asked IsNot Nothing Then mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, mySyncMem.theLock, "%M:0"))
                Threading.Thread.Sleep(Math.Max(nextCallIn, 1000))
            End While
        Catch ex As Exception
            showErrMsg("Lock thread ended: " & ex.ToString)
        Finally
            mySyncMem.Dispose()
        End Try
    End Sub

    ''' <summary>A client's "Z:" command, the hex of a classic packet: byte 1 the command, byte 2, byte 3
    ''' the length (the client sends 0, so it is set here), then data. Byte 0 (the client sends &amp;H32 or
    ''' &amp;H20; what it means is in no file) is the checksum on the wire, so it is put back in front of the
    ''' lock's reply, which goes to the client as "%Z:" and the reply's hex.</summary>
    Private Sub doCommand(hex As String)
        Dim pkt As Byte() = HexToArr(hex)
        If pkt.Length < 4 Then Return
        pkt(3) = CByte(pkt.Length)
        Dim reply As Byte() = mySyncMem.exchangeCommand(pkt, 0, "Command: " & hex2(pkt(1)))
        If reply Is Nothing Then Return
        reply(0) = pkt(0)
        mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, mySyncMem.theLock, "%Z:" & hexArr(reply)))
    End Sub

    Public Sub updateMessage(msg As String, frac As Integer, total As Integer)
        _curStat = New ctlNewLockConn.myStat(msg, frac, total)
    End Sub

    Public Sub updateMessage(frac As Integer, total As Integer)
        updateMessage(If(_curStat Is Nothing, "", _curStat.st), frac, total)
    End Sub

    Public Sub updateValues(msg As String)
        updateMessage(msg, 0, 0)
    End Sub

    ''' <summary>A bare ping packet (command 0, length 4) and its answer keep the link awake.</summary>
    Public Sub doBoringPing()
        Dim ping As Byte() = {0, 0, 0, 4}
        mySyncMem.msMainCom.sendPacket(ping, 0)
        mySyncMem.msMainCom.tryGetPacket()
    End Sub

    ''' <summary>The firmware type that a lock's ROM version names (the version itself).</summary>
    Public Function firmwareType(st As String) As String
        Return st
    End Function

    ''' <summary>Shows a lock image in a flash viewer on the main form's thread.</summary>
    Public Sub ReqViewMemLock(theLock As clsMemLock, viewName As String)
        frmStart.theFrmStart.BeginInvoke(New MethodInvoker(Sub() theLock.showMemLock(viewName)))
    End Sub
End Class
