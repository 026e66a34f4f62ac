''' <summary>
''' One link to a new-style (flash) lock: its comm channel, the lock image read from it
''' (_theLock) and a flash device view of that image (_jf). It stands in the slot table
''' (clsLockConnInfo) under the lock's serial number.
''' </summary>
''' <remarks>
''' The new locks' command set (login, parameter, format, page and log reads, writes, time, fast
''' mode, code upload) is in none of the files; those members say so with a jxCommErr, which ends
''' the update cycle, as a lost lock would.
''' </remarks>
Friend Class clsNewFlashConnection
    Implements iClsSyncMem
    Implements IDisposable

    Public ReadOnly theComm As clsComm
    Public ReadOnly myProc As clsNewLockProc
    Public _theLock As New clsNewFlash
    Public _jf As New jFlash(1024, 4096)
    Private myConInfo As clsLockConnInfo
    Private _reqFastValue As Integer
    Private disposedValue As Boolean

    Public Sub New(theProc As clsNewLockProc, theComm As clsComm)
        Me.theComm = theComm
        myProc = theProc
        myConInfo = clsLockConnInfo.addSyncMem(theProc, Me)
    End Sub

    Public ReadOnly Property theLock As clsNewFlash
        Get
            Return _theLock
        End Get
    End Property

    ''' <summary>The lock's serial number in hex, or dashes while it is unknown.</summary>
    Public ReadOnly Property lockSN As String
        Get
            If _theLock.lockSN Is Nothing Then Return New String("-"c, 16)
            Return hexArr(_theLock.lockSN, 0, 8)
        End Get
    End Property

    Public ReadOnly Property lockSNForSlot As String Implements iClsSyncMem.theLock
        Get
            Return lockSN
        End Get
    End Property

    Public ReadOnly Property lockDescString As String
        Get
            Return _theLock.lockDescString
        End Get
    End Property

    Public ReadOnly Property isDisposed As Boolean Implements iClsSyncMem.isDisposed
        Get
            Return disposedValue
        End Get
    End Property

    Public ReadOnly Property msMainCom As clsComm Implements iClsSyncMem.msMainCom
        Get
            Return theComm
        End Get
    End Property

    Public Property reqFastValue As Integer Implements iClsSyncMem.reqFastValue
        Get
            Return _reqFastValue
        End Get
        Set(value As Integer)
            _reqFastValue = value
        End Set
    End Property

    Public Sub PacketLogMsg(st As String)
        theComm.packetLogQueue.write(New clsComm.packetLogItem(st))
    End Sub

    Public Sub AssertStillConnected()
        If Not theComm.commAlive Then Throw New jxCommErr("Lock disconnected")
    End Sub

    ''' <summary>Sends one packet and returns the answer (Nothing when none came in time).</summary>
    Public Function ExchangePacket(pkt As Byte(), timeout As Integer) As Byte()
        theComm.sendPacket(pkt, 0)
        Return theComm.tryGetPacket(timeout)
    End Function

    Private Function notInFiles(what As String) As Exception
        Return New jxCommErr(what & ": the new locks' command is not in the files")
    End Function

    Public Function tryLogin() As Boolean
        Throw notInFiles("Login")
    End Function
    Public Function trySync() As Boolean
        Throw notInFiles("Sync")
    End Function
    Public Function tryMiniPing() As Boolean
        Throw notInFiles("Mini ping")
    End Function
    Public Function GetLockTParams() As Byte()
        Throw notInFiles("Read T-params")
    End Function
    Public Sub GetLockFormat()
        Throw notInFiles("Read format")
    End Sub
    Public Sub ReadFromLock()
        Throw notInFiles("Read lock")
    End Sub
    Public Sub WriteChangesToLock(outLock As clsNewFlash)
        Throw notInFiles("Write lock")
    End Sub
    Public Sub readLogs()
        Throw notInFiles("Read logs")
    End Sub
    Public Function checkTime(maxErr As Integer) As Boolean
        Throw notInFiles("Read time")
    End Function
    Public Sub doSetTime()
        Throw notInFiles("Set time")
    End Sub
    Public Sub doSetFastMode(mode As Integer, msg As String)
        Throw notInFiles("Fast mode")
    End Sub
    Public Sub doSetFastSlowMode(mode As Integer, timeout As Integer)
        Throw notInFiles("Fast mode")
    End Sub
    Public Function uploadCode(force As Boolean, mode As iLockConnection.UploadMode) As Boolean
        Throw notInFiles("Code upload")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If disposedValue Then Return
        disposedValue = True
        theComm.Dispose()
    End Sub
End Class

''' <summary>A link to a lock, as the code upload sees it.</summary>
Friend Interface iLockConnection
    Enum UploadMode
        NormalUpload
    End Enum
End Interface
