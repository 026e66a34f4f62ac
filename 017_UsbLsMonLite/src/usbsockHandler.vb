''' <summary>
''' One of the two channels that usbSockMaster carries over the HID link: bytes from the unit wait
''' in rxQueue for Read, bytes for the unit wait in txQueue until usbSockMaster.sockPoll sends them.
''' </summary>
Public Class usbsockHandler
    ''' <summary>Set by IdleFilter from the unit's reports.</summary>
    Public Shared unitReportsIdle As Boolean

    ''' <summary>Bytes from the unit beyond this, unread, are dropped oldest first.</summary>
    Private Const maxQueued As Integer = 65536
    Public ReadOnly Channel As Integer
    Private ReadOnly rxQueue As New Queue(Of Byte)
    Private ReadOnly txQueue As New Queue(Of Byte)
    Private rxCount, txCount As Long

    Public Sub New(chan As Integer)
        Channel = chan
    End Sub

    ''' <summary>Called by usbSockMaster with a report's payload.</summary>
    Friend Sub fromUsb(dat() As Byte, ofs As Integer, length As Integer)
        SyncLock rxQueue
            For i = ofs To ofs + length - 1
                rxQueue.Enqueue(dat(i))
            Next
            Do While rxQueue.Count > maxQueued
                rxQueue.Dequeue()
            Loop
            rxCount += length
            Monitor.PulseAll(rxQueue)
        End SyncLock
    End Sub

    ''' <summary>Takes up to max bytes for the unit, or Nothing when none wait.</summary>
    Friend Function takeForUsb(max As Integer) As Byte()
        SyncLock txQueue
            If txQueue.Count = 0 Then Return Nothing
            Dim n = Math.Min(max, txQueue.Count)
            Dim b(n - 1) As Byte
            For i = 0 To n - 1
                b(i) = txQueue.Dequeue()
            Next
            txCount += n
            Return b
        End SyncLock
    End Function

    ''' <summary>Reads what the unit sent, waiting up to timeoutMs; 0 when nothing came.</summary>
    Public Function Read(buf() As Byte, ofs As Integer, count As Integer, timeoutMs As Integer) As Integer
        SyncLock rxQueue
            If rxQueue.Count = 0 Then Monitor.Wait(rxQueue, timeoutMs)
            Dim n = Math.Min(count, rxQueue.Count)
            For i = 0 To n - 1
                buf(ofs + i) = rxQueue.Dequeue()
            Next
            Return n
        End SyncLock
    End Function

    ''' <summary>Queues bytes for the unit; the next sockPoll sends them.</summary>
    Public Sub Write(buf() As Byte, ofs As Integer, count As Integer)
        SyncLock txQueue
            For i = ofs To ofs + count - 1
                txQueue.Enqueue(buf(i))
            Next
        End SyncLock
    End Sub

    Public Function StatusReport() As String
        Return String.Format("ch{0} rx={1} tx={2} ", Channel, Interlocked.Read(rxCount), Interlocked.Read(txCount))
    End Function
End Class
