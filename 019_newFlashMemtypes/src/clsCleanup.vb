''' <summary>
''' Holds weak references to disposable objects so that they can be disposed together at shutdown
''' without being kept alive. addThing registers an object, poll drops references whose targets were
''' collected, and forceCleanup disposes each live target once. The lock on the list also guards the
''' shutdown flag, so after forceCleanup begins, addThing disposes new objects at once.
''' </summary>
Public Class clsCleanup

    Public Shared ReadOnly mainCleaner As New clsCleanup

    Private items As New List(Of WeakReference)
    Private forcingShutdown As Boolean = False

    Public Sub addThing(newThing As IDisposable)
        Dim wr As New WeakReference(newThing)
        Dim callDispose As Boolean
        SyncLock items
            callDispose = forcingShutdown
            If Not forcingShutdown Then items.Add(wr)
        End SyncLock
        ' Dispose runs after the lock is released, so no dispose code runs while the list is
        ' locked.
        If callDispose Then newThing.Dispose()
    End Sub

    '#########################################################################
    '#########################################################################

    Public Sub poll()
        Dim deadGuys As List(Of WeakReference) = Nothing
        SyncLock items
            For Each wr As WeakReference In items
                If Not wr.IsAlive Then
                    If deadGuys Is Nothing Then deadGuys = New List(Of WeakReference)
                    deadGuys.Add(wr)
                End If
            Next
            ' Dead entries are removed in a second pass because the list cannot change while it is
            ' being enumerated.
            If deadGuys IsNot Nothing Then
                For Each deadRef As WeakReference In deadGuys
                    items.Remove(deadRef)
                Next
            End If
        End SyncLock
    End Sub

    '#########################################################################
    '#########################################################################

    Public Function forceCleanup() As List(Of Exception)
        Dim exceptions As New List(Of Exception)
        Dim liveTargets As List(Of IDisposable) = Nothing
        SyncLock items
            ' A repeated call returns Nothing, not an empty list.
            If forcingShutdown Then Return Nothing
            forcingShutdown = True
            For Each wr As WeakReference In items
                Dim thing As IDisposable = TryCast(wr.Target, IDisposable)
                If thing IsNot Nothing Then
                    If liveTargets Is Nothing Then liveTargets = New List(Of IDisposable)
                    liveTargets.Add(thing)
                End If
            Next
        End SyncLock
        If liveTargets IsNot Nothing Then
            For Each thing As IDisposable In liveTargets
                Try
                    thing.Dispose()
                Catch ex As Exception
                    ' A failing Dispose does not stop the others; its exception goes back to the
                    ' caller.
                    exceptions.Add(ex)
                End Try
            Next
        End If
        Return exceptions
    End Function
End Class
