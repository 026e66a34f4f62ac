' Runs one worker thread that launches lock updates when asked, and lets other threads request an
' update and wait for it to finish. A requester calls reqUpdate, which raises pollsRequested under
' waiterForRequestAdded and pulses the worker. The worker, started through lockviewInterfaceProc,
' increments pollsStarted and runs UpdateFromAllLocks outside any lock. It then copies
' pollsStarted into pollsCompleted under waiterForRequestCompleted and wakes all waiters. Both
' shared entry points use the single shared instance, so they share its counters and worker.
' interfaceOk is True only while the loop runs and has refreshed its poll stamp within 60 seconds.
Imports System.Threading

Public Class clsLockviewInterface
    Dim th As System.Threading.Thread

    Private Shared theInterface As New clsLockviewInterface()

    Private _lastPollTimer As Stopwatch = Stopwatch.StartNew()
    ''' <summary>
    ''' Holds the stopwatch's elapsed milliseconds at the last reset; it is read through Interlocked
    ''' so other threads never see a torn 64-bit value.
    ''' </summary>
    Private _lastPollTime As Long
    Public ReadOnly Property timeSincePoll As Long
        Get
            ' For example, a stopwatch at 70000 ms with a last reset at 5000 ms gives 65000, which
            ' makes interfaceOk False.
            Return _lastPollTimer.ElapsedMilliseconds - Interlocked.Read(_lastPollTime)
        End Get
    End Property

    Public Sub ResetTimeSincePoll()
        Dim prevLPT As Long = Interlocked.Read(_lastPollTime)
        ' Stores the new stamp only if no other thread changed the value since the read; otherwise
        ' that thread's stamp is kept.
        Interlocked.CompareExchange(_lastPollTime, _lastPollTimer.ElapsedMilliseconds, prevLPT)
    End Sub

    ''' <summary>
    ''' Runs each updater call on the calling thread and logs its result, including two update
    ''' launches in a row; the thread id can be compared with the worker's.
    ''' </summary>
    Public Shared Sub TestAddingNumbers()
        Try
            Dim thisUpdater As New dummyLvUpdate()
            modGlobal.showMsg("Adding two numbers")
            Dim xy As Integer = thisUpdater.AddTwoNumbers(999, 1)
            modGlobal.showMsg("Result was " + xy.ToString())

            modGlobal.showMsg("Getting version")
            xy = thisUpdater.GetVersion()
            modGlobal.showMsg("Result was " + xy.ToString())

            modGlobal.showMsg("Updating lock (twice)")
            xy = thisUpdater.UpdateFromAllLocks()
            modGlobal.showMsg("Result was " + xy.ToString())

            xy = thisUpdater.UpdateFromAllLocks()
            modGlobal.showMsg("Result was " + xy.ToString())

            modGlobal.showMsg("TestThread=" + Thread.CurrentThread.ManagedThreadId.ToString())
        Catch ex As Exception
            modGlobal.showErrMsg("TestAddingNumbers fail: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' pollsStarted and pollsRequested change only under waiterForRequestAdded; pollsCompleted
    ''' changes only under waiterForRequestCompleted.
    ''' </summary>
    Private pollsStarted As Integer
    Private pollsCompleted As Integer
    Private pollsRequested As Integer
    Private waiterForRequestAdded As New Object()
    Private waiterForRequestCompleted As New Object()

    Public ReadOnly Property interfaceOk() As Boolean
        Get
            Return _interfaceOk AndAlso timeSincePoll < 60000
        End Get
    End Property
    Private _interfaceOk As Boolean

    Public Sub doLockviewIntfProc()
        Dim thisUpdater As New dummyLvUpdate()

        ' Seconds to sleep after a failed cycle; it doubles on each failure and returns to 1 after
        ' a success.
        Dim coolDown As Integer = 1

        Try
            modGlobal.showMsg("thisUpdater getversion was " + thisUpdater.GetVersion().ToString())

            Do
                Try
                    Dim rslt As Integer
                    SyncLock (waiterForRequestAdded)
                        _interfaceOk = True
                        ResetTimeSincePoll()
                        ' The loop re-checks after every timeout or wake. The 15-second wait lets
                        ' it notice quitRequested and refresh the stamp, so interfaceOk stays True
                        ' while idle.
                        While (pollsRequested <= pollsCompleted)
                            If (modGlobal.quitRequested) Then Exit Sub
                            ResetTimeSincePoll()
                            Monitor.Wait(waiterForRequestAdded, 15000)
                        End While
                        ' Incremented inside the lock, so a request arriving during this pass
                        ' targets the next pass. Example: with 3 started and 3 completed, a
                        ' request sets 4, the worker starts pass 4, and on completion the
                        ' requester sees 4 <= 4.
                        pollsStarted = pollsStarted + 1
                    End SyncLock

                    Try
                        modGlobal.showMsg("Doing update cycle")
                        extensions.updaterBusy = True
                        rslt = thisUpdater.UpdateFromAllLocks()
                        modGlobal.showMsg(String.Format("Did update cycle--result={0}", rslt))
                    Finally
                        extensions.updaterBusy = False
                        SyncLock (waiterForRequestCompleted)
                            ' Completing pass N releases every requester whose target is N or
                            ' less.
                            pollsCompleted = pollsStarted
                            Monitor.PulseAll(waiterForRequestCompleted)
                        End SyncLock
                    End Try

                    coolDown = 1
                Catch ex As Exception
                    modGlobal.showErrMsg("Recoverable exception in DLL poll: " + ex.ToString)
                    For tick As Integer = 1 To coolDown
                        Threading.Thread.Sleep(1000)
                        If modGlobal.quitRequested Then Exit For
                    Next
                    ' Waits run 1, 2, 4 … 1024, 2048 seconds, then stay at 3600: once the value
                    ' reaches 1800 it is reset to 1800 and doubled.
                    If (coolDown >= 1800) Then coolDown = 1800
                    coolDown = coolDown * 2
                    thisUpdater = New dummyLvUpdate()
                End Try
            Loop
        Catch ex As Exception
            modGlobal.showErrMsg("Fatal exception in DLL poll: " + ex.ToString)
        Finally
            ' Also runs when Exit Sub leaves on quitRequested, so interfaceOk turns False on every
            ' exit.
            _interfaceOk = False
        End Try
    End Sub

    Public Shared Sub lockviewInterfaceProc()
        theInterface.doLockviewIntfProc()
    End Sub

    Public Shared Sub reqUpdate(lockSn As Byte(), pingback As MethodInvoker)
        theInterface.doReqUpdate(lockSn, pingback)
    End Sub

    Public Sub doReqUpdate(lockSn As Byte(), pingback As MethodInvoker)
        ' The caller gives up after 15 seconds by AdjDateTime.
        Dim startOfWaiting As DateTime = AdjDateTime.Now()
        Dim endOfWaiting As DateTime = startOfWaiting.AddSeconds(15)
        modGlobal.updateMsg("Requesting LockViewUpdate")
        Dim targ As Integer
        SyncLock (waiterForRequestAdded)
            ' The target is based on pollsStarted, so requesters that arrive together share one
            ' target and one pass.
            pollsRequested = pollsStarted + 1
            targ = pollsRequested
            Monitor.Pulse(waiterForRequestAdded)
        End SyncLock

        While (True)
            modGlobal.updateMsg("Requested LockViewUpdate")
            SyncLock (waiterForRequestCompleted)
                If (targ <= pollsCompleted) Then Exit While
                ' Gives up on quit, on an unhealthy worker, or when the deadline has passed.
                If modGlobal.quitRequested OrElse Not interfaceOk OrElse (AdjDateTime.Now() > endOfWaiting) Then
                    modGlobal.updateMsg("Gave up on LockViewUpdate")
                    modGlobal.showMsg("Gave up on LockViewUpdate")
                    Exit Sub
                End If
                ' Waits at most 1 second, then calls pingback outside the lock, so pingback runs
                ' about once a second while waiting.
                Monitor.Wait(waiterForRequestCompleted, 1000)
            End SyncLock
            modGlobal.updateMsg("Requested LockViewUpdate (pingback)")
            pingback()
        End While
        modGlobal.showMsg("Received ack from LockViewUpdate")
        modGlobal.updateMsg("Received ack from LockViewUpdate")
    End Sub
End Class
