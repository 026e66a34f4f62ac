''' <summary>
''' Allows at most one active manager per lock serial number, tracked in a shared dictionary of weak
''' references. createNew returns Nothing while a manager for that serial is alive and not disposed.
''' Disposing it, or letting it be collected, frees the serial for the next caller.
''' </summary>
Class clsSnLockoutMgr
    Implements IDisposable

    Private Shared lockoutList As New Dictionary(Of String, WeakReference)
    Private _isAlive As Boolean

    Public ReadOnly Property IsAlive As Boolean
        Get
            Return _isAlive
        End Get
    End Property

    ''' <summary>
    ''' Private, so instances come only from createNew.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function createNew(ByVal lockSN As String) As clsSnLockoutMgr
        Dim newMgr As New clsSnLockoutMgr()
        SyncLock lockoutList
            Dim existRef As WeakReference = Nothing

            If lockoutList.TryGetValue(lockSN, existRef) Then
                Dim existMgr As clsSnLockoutMgr = Nothing
                If existRef Is Nothing = False Then
                    existMgr = TryCast(existRef.Target, clsSnLockoutMgr)
                End If
                ' A collected target reads as Nothing, so that entry counts as released just like
                ' a disposed one.
                If existMgr Is Nothing = False AndAlso existMgr.IsAlive = True Then
                    Return Nothing
                End If
                ' The stale entry is removed first so the Add below does not fail on a duplicate
                ' key.
                lockoutList.Remove(lockSN)
            End If

            newMgr._isAlive = True
            lockoutList.Add(lockSN, New WeakReference(newMgr))
            Return newMgr
        End SyncLock

    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        _isAlive = False
    End Sub
End Class
