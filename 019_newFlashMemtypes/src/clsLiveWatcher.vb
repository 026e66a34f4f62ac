''' <summary>
''' Counts live objects per type name from weak references kept in a dictionary of lockable holders.
''' Both counting paths look the holder up under the dictionary lock and then prune it under the
''' holder's own lock. Pruning swaps in a new list with only the live references, so collected
''' objects are dropped as they are counted. GetCounts copies the entries first, so the dictionary
''' stays unlocked while each list is pruned.
''' </summary>
Public Class clsLiveWatcher

    Private majorDict As New Dictionary(Of String, Holder(Of List(Of WeakReference)))

    Public Sub AddThing(typeName As String, theThing As Object)
    End Sub

    Public Function GetCount(typeName As String) As Integer
        Dim oldHolder As Holder(Of List(Of WeakReference)) = Nothing

        ' The dictionary lock covers only the lookup; pruning below holds just this holder's lock.
        SyncLock majorDict
            If Not majorDict.TryGetValue(typeName, oldHolder) Then Return 0
        End SyncLock

        SyncLock oldHolder
            Dim newList As New List(Of WeakReference)()
            Dim theCount As Integer = 0
            ' Each pruning pass builds a new list and then assigns it to It.
            For Each item In oldHolder.It
                If item.IsAlive Then
                    theCount += 1
                    newList.Add(item)
                End If
            Next
            oldHolder.It = newList
            Return theCount
        End SyncLock

    End Function
    Public Function GetCounts() As IDictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)()
        Dim holderArray() As KeyValuePair(Of String, Holder(Of List(Of WeakReference)))

        SyncLock majorDict
            ' An empty dictionary gives ReDim (-1), a zero-length array, so the result is an empty
            ' dictionary.
            ReDim holderArray(majorDict.Count - 1)
            ' Index starts at 0 without an initializer.
            Dim index As Integer
            For Each item In majorDict
                holderArray(index) = item
                index += 1
            Next

        End SyncLock

        For Each item In holderArray
            SyncLock item.Value

                Dim newList As New List(Of WeakReference)()
                Dim theCount As Integer = 0
                For Each xitem In item.Value.It
                    If xitem.IsAlive() Then
                        theCount += 1
                        newList.Add(xitem)
                    End If
                Next
                item.Value.It = newList
                result.Add(item.Key, theCount)
            End SyncLock

        Next

        Return result
    End Function


    ''' <summary>
    ''' A mutable box, so a list can be replaced while the same holder object stays in the
    ''' dictionary and serves as the lock target.
    ''' </summary>
    Public Class Holder(Of T)
        Public It As T
        Public Sub New(ByVal It As T)
            Me.It = It
        End Sub
    End Class

End Class
