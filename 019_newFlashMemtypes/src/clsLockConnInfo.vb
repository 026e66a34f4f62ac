' Keeps a shared table of up to 100 slots, each pairing a lock's sync-memory channel with its
' processing object and the TCP session that owns it. addSyncMem prunes dead slots with
' cleanConnections before claiming a free one, and TCP sessions read the same table to list, take
' and release locks. Slot changes here go through Interlocked.CompareExchange, so a slot only
' changes if it still holds the value the thread read.
Imports System.Threading
Imports lvAppLogging

Friend Class clsLockConnInfo
    Public Const absMaxConnections As Integer = 100
    ''' <summary>
    ''' Admission limit the TCP sessions check before accepting another lock connection; it is
    ''' separate from the array size, which caps how many slots can exist.
    ''' </summary>
    Public Shared reqMaxConnections As Integer = 8
    Public Shared Connections(absMaxConnections - 1) As clsLockConnInfo
    Public theComm As iClsSyncMem
    Public OwnerPC As clsTcpConn
    Public theProc As iClsLockProc
    Public slotNumber As Integer

    Public Sub New(ByVal theProc As iClsLockProc, ByVal theComm As iClsSyncMem)
        Me.theComm = theComm
        Me.theProc = theProc
        slotNumber = 0
        OwnerPC = Nothing
    End Sub
    Public ReadOnly Property theLock As String
        Get
            If theComm IsNot Nothing AndAlso Not theComm.isDisposed Then
                Return theComm.theLock
            Else
                ' Placeholder returned when the channel is missing or disposed, so callers
                ' comparing lock names get a fixed 16-character value instead of an exception.
                Return "----------------"
            End If
        End Get
    End Property
    Public Shared Function cleanConnections() As Integer
        Dim usingConnectionCount As Integer = 0
        For slot = 0 To absMaxConnections - 1
            Dim lci As clsLockConnInfo = Connections(slot)
            If lci IsNot Nothing Then
                Dim sm As iClsSyncMem = lci.theComm
                If sm IsNot Nothing Then
                    If sm.isDisposed Then
                        ' Both swaps succeed only if nothing replaced the value meanwhile, so a
                        ' slot refilled by addSyncMem on another thread is not wiped.
                        Interlocked.CompareExchange(Of iClsSyncMem)(lci.theComm, Nothing, sm)
                        Interlocked.CompareExchange(Of clsLockConnInfo)(Connections(slot), Nothing, lci)
                    Else
                        usingConnectionCount += 1
                    End If
                Else
                    Interlocked.CompareExchange(Of clsLockConnInfo)(Connections(slot), Nothing, lci)
                End If
            End If
        Next

        Return usingConnectionCount
    End Function

    Public Shared Function addSyncMem(ByVal theProc As iClsLockProc, ByVal theSyncMem As iClsSyncMem) As clsLockConnInfo
        Dim mNew As New clsLockConnInfo(theProc, theSyncMem)
        Dim lockCount As Integer = cleanConnections()
        For slot = 0 To absMaxConnections - 1
            If Connections(slot) Is Nothing Then
                mNew.slotNumber = slot
                ' The slot number is set before publishing; if another thread claims this slot
                ' first, the exchange returns non-null and the search moves on, returning Nothing
                ' when all 100 slots are taken.
                If Interlocked.CompareExchange(Of clsLockConnInfo)(Connections(slot), mNew, Nothing) Is Nothing Then
                    showMsg(String.Format("AddSyncMem [{0} others; use index {1}]", lockCount, slot))
                    clsTcpConn.OtherConnectionCount = lockCount
                    Return Connections(slot)
                End If
            End If
        Next
        Return Nothing
    End Function

End Class
