''' <summary>A lock's memory image (clsNewFlash for the new locks).</summary>
Friend Interface iMemLock
    ReadOnly Property lockDescString As String
    ReadOnly Property lockSN As Byte()
    Function loadFromDatabase(ByVal subID As Integer) As Boolean
    Sub savePassword()
    Sub storeToDatabase(ByVal subID As Integer)
    Function ExportToJcLock() As jcLock
    Function Clone() As iMemLock
    Sub setupMemFormat(ByVal structInfo() As Byte)
    Function diffLock(ByVal refVersion As iMemLock, ByVal ignoreLogs As Boolean) As String
    Function matchesLock(ByVal refVersion As iMemLock, ByVal ignoreLogs As Boolean) As Boolean
End Interface

''' <summary>
''' A lock link as the slot table (clsLockConnInfo) and the TCP clients see it: which lock is on it,
''' its comm channel and the fast-mode request.
''' </summary>
Friend Interface iClsSyncMem
    ReadOnly Property theLock As String
    ReadOnly Property isDisposed As Boolean
    ReadOnly Property msMainCom As clsComm
    Property reqFastValue As Integer
End Interface

''' <summary>The thread that serves one lock link; curStat is what clsTcpConn sends as "%I:".</summary>
Friend Interface iClsLockProc
    ReadOnly Property curStat As ctlNewLockConn.myStat
End Interface

''' <summary>Where a long job reports its progress (frmWait, or nothing).</summary>
Public Interface iUpdateMsg
    Sub updateMessage(frac As Integer, total As Integer)
    Sub updateMessage(newText As String, frac As Integer, total As Integer)
End Interface

''' <summary>An item that clsLogSpitter can write as one line of its log page.</summary>
Public Interface iToLogString
    Function toLogString() As String
End Interface
