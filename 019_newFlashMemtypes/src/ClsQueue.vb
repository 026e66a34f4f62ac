Imports System.Threading ' for Interlocked class
Imports System.Runtime.CompilerServices

''' <summary>
''' Append-only linked queue. Each reader keeps its own position, so several readers can see the
''' same items.
''' </summary>
Public Class clsQueue(Of T)  ' requires a queued type (every object is OK)
    Private Class queueItem
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Links itself after the tail by swapping the tail's nextItem from Nothing to Me. If
        ''' another writer linked first, it retries against the new tail.
        ''' </summary>
        Public Sub New(dat As T, theQueue As clsQueue(Of T))

            itemContent = dat
            Dim lastitm As queueItem
            Do
                lastitm = theQueue.LastItem
                ' Keeps seq non-negative: after 2147483647 the next seq is 0.
                seq = CInt((CLng(lastitm.seq) + 1) And biggish_Mask)
            Loop While (System.Threading.Interlocked.CompareExchange(lastitm.nextItem, Me, Nothing) IsNot Nothing)
        End Sub
        Public nextItem As queueItem
        Public ReadOnly itemContent As T
        Public ReadOnly seq As Integer
    End Class
    ''' <summary>
    ''' We never let LastItem pass bu a lot, so bound the comparison to 0x7fffffff
    ''' </summary>
    ''' <remarks></remarks>
    Const biggish_Mask As Integer = 2147483647
    ''' <summary>
    ''' myLastItem can lag behind nodes that are already linked, so this walks to the real tail. The
    ''' swap retries if another thread moved myLastItem meanwhile.
    ''' </summary>
    Private ReadOnly Property LastItem As queueItem
        Get
            If myLastItem.nextItem IsNot Nothing Then
                Dim itm1 As queueItem
                Dim nextItm As queueItem = myLastItem
                Do
                    itm1 = myLastItem
                    Do While (nextItm.nextItem IsNot Nothing)
                        nextItm = nextItm.nextItem  'advance
                    Loop
                    ' now try to set the pointer:
                Loop While (Interlocked.CompareExchange(myLastItem, nextItm, itm1) IsNot itm1)
            End If
            Return myLastItem
        End Get
    End Property
    ''' <summary>
    ''' Starts as an empty seq-0 node so there is always a node to link after.
    ''' </summary>
    Private myLastItem As New queueItem  ' is a dummy: use LastItem to pull the real thing
    Sub write(dat As T)
        ' Nothing is dropped because read returns Nothing to mean empty.
        If dat IsNot Nothing Then
            'this creates a new last Item and sets the old last Item's nextPtr to it
            ' if our thread sucks, rewinds, and tries again
            Dim lastItm As queueItem
            Dim addedItem As New queueItem
            lastItm = LastItem ' always take one step behind 
            addedItem = New queueItem(dat, Me)
            ' Advancing myLastItem is best effort. If it fails, LastItem catches up on the next
            ' call.
            Interlocked.CompareExchange(myLastItem, addedItem, lastItm)
        End If
    End Sub
    Public Function newReader() As reader
        Return New reader(Me)
    End Function
    Class reader
        Public ReadOnly theQueue As clsQueue(Of T)
        Private ItemBeforeNext As queueItem
        ''' <summary>
        ''' A new reader sees only items written after it was created.
        ''' </summary>
        Public Sub New(theQueue As clsQueue(Of T)) 'start where the queue ends (behind by one)
            Me.theQueue = theQueue
            ItemBeforeNext = theQueue.LastItem
        End Sub
        Public Sub New(theReader As reader) 'make another reader of the same data
            theQueue = theReader.theQueue
            ItemBeforeNext = theReader.ItemBeforeNext
        End Sub
        Public Sub New() 'create the queue
            theQueue = New clsQueue(Of T)()
            ItemBeforeNext = theQueue.LastItem
        End Sub
        Function read() As T
            'see if next item is there
            'reading doesn't change the queue, so read, then check
            Dim refPos As queueItem
            Do
                refPos = ItemBeforeNext
                If refPos.nextItem Is Nothing Then
                    Return Nothing
                End If
            Loop While Interlocked.CompareExchange(ItemBeforeNext, refPos.nextItem, refPos) IsNot refPos
            Return refPos.nextItem.itemContent
        End Function
        Sub write(dat As T) 'write a piece of data to the queue 
            theQueue.write(dat)
        End Sub
        ''' <summary>
        ''' Moves only this reader to the tail. Other readers keep their items.
        ''' </summary>
        Sub clear()  'clear the queue (empty it)
            Dim refPos As queueItem
            Dim LastQueueItem As queueItem
            Do
                refPos = ItemBeforeNext
                LastQueueItem = theQueue.LastItem
            Loop Until Interlocked.CompareExchange(ItemBeforeNext, LastQueueItem, refPos) Is refPos
        End Sub
        Function count() As Integer  'return the items between the reader and the end of the queue
            'will get confused by one that has over 0x7f000000 (2 billion) items in the Q or running just isn't keeping up...
            Return (theQueue.LastItem.seq - ItemBeforeNext.seq) And biggish_Mask
        End Function
        Function anyData() As Boolean  'return whether data is available
            ' Equal seq means this reader is at the tail.
            Return (theQueue.LastItem.seq <> ItemBeforeNext.seq)
        End Function
    End Class
End Class
