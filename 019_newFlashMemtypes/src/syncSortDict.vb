' Wraps a SortedDictionary so every lookup, insert and update runs inside a lock on that inner
' dictionary object. Enumeration works differently: the Enumerator takes the same lock when it is
' built and keeps it until Dispose. Other threads block for the whole walk, while the owning
' thread, since Monitor is reentrant, can still call in. The enumerator must be disposed on the
' thread that created it, as For Each does, or the lock stays held.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Threading

''' <summary>
''' performs thread synchronizaiton on acceses of a sorted dictionary 
''' </summary>
''' <typeparam name="T"></typeparam>
''' <typeparam name="U"></typeparam>
''' <remarks></remarks>
Friend Class syncSortDict(Of T, U) : Implements System.Collections.Generic.IEnumerable(Of KeyValuePair(Of T, U))

    ''' <summary>
    ''' Serves as both the storage and the lock object shared by all members and enumerators; it is
    ''' assigned only in the constructor.
    ''' </summary>
    Private theDict As SortedDictionary(Of T, U)


    ''' <summary>
    ''' creates an empty synchronized sorted dictionary
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        theDict = New System.Collections.Generic.SortedDictionary(Of T, U)
    End Sub

    ''' <summary>
    ''' tests if a key is in the dictionary
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function containsKey(ByVal key As T) As Boolean
        SyncLock theDict
            Return theDict.ContainsKey(key)
        End SyncLock
    End Function

    ''' <summary>
    ''' add a key to a dictionary
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal key As T, ByVal value As U)
        SyncLock theDict
            ' Throws if the key is already present, unlike the indexer setter, which overwrites.
            theDict.Add(key, value)
        End SyncLock
    End Sub

    ''' <summary>
    ''' indexing with key
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property item(ByVal key As T) As U
        Set(ByVal value As U)
            SyncLock theDict
                theDict.Item(key) = value
            End SyncLock
        End Set
        Get
            SyncLock theDict
                ' Throws for an absent key; TryGetValue is the non-throwing lookup.
                Return theDict.Item(key)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' tries to get an item from the dictionary
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TryGetValue(ByVal Key As T, ByRef Value As U) As Boolean
        SyncLock theDict
            ' On a miss, SortedDictionary sets Value to the default of U and returns False.
            Return theDict.TryGetValue(Key, Value)
        End SyncLock
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of T, U)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of T, U)).GetEnumerator
        SyncLock theDict
            ' The Enumerator constructor enters this monitor a second time, so after this SyncLock
            ' exits, the lock stays owned until the enumerator is disposed.
            Return New Enumerator(theDict, CType(theDict.GetEnumerator(), IEnumerator(Of KeyValuePair(Of T, U))))
        End SyncLock
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        SyncLock theDict
            ' Lock ownership passes to the enumerator the same way as in the generic version.
            Return New Enumerator(theDict, CType(theDict.GetEnumerator(), IEnumerator(Of KeyValuePair(Of T, U))))
        End SyncLock
    End Function

    Public Class Enumerator : Implements IEnumerator(Of KeyValuePair(Of T, U))

        Private myEnumerator As IEnumerator(Of KeyValuePair(Of T, U))
        Private myDict As SortedDictionary(Of T, U)
        Public ReadOnly Property Current As KeyValuePair(Of T, U) Implements System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of T, U)).Current
            Get
                Return myEnumerator.Current
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return myEnumerator.Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Other threads cannot modify the dictionary during enumeration, but a change made by
            ' this same thread makes the underlying enumerator throw.
            Return myEnumerator.MoveNext()
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            myEnumerator.Reset()
        End Sub

        Public Sub New(ByVal theDict As SortedDictionary(Of T, U), ByVal theEnumerator As IEnumerator(Of KeyValuePair(Of T, U)))
            ' The lock is entered first so that it is held for the enumerator's whole lifetime; it
            ' is released only in Dispose.
            Monitor.Enter(theDict)
            myDict = theDict
            myEnumerator = theEnumerator
        End Sub

#Region "IDisposable Support"
        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                myEnumerator.Dispose()
            Finally
                ' Clearing myDict atomically means a second Dispose finds Nothing and does not
                ' exit the monitor twice.
                Dim tmDict As SortedDictionary(Of T, U) = Threading.Interlocked.Exchange(myDict, Nothing)
                If tmDict IsNot Nothing Then Monitor.Exit(tmDict)
            End Try
        End Sub
#End Region

    End Class

End Class
