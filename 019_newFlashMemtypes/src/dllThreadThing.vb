' Builds an updater on a dedicated background thread and makes Init block until it exists. dllProc
' assigns the shared field and pulses under the thread object's lock. Init waits while the field
' is Nothing, so a pulse sent before it starts waiting is not lost.
Imports System.Threading

Class dllThreadThing
    Private Shared thisUpdater As dummyLvUpdate
    Private Shared dllThread As New Threading.Thread(AddressOf dllProc)

    Public Shared Sub dllProc()
        thisUpdater = New dummyLvUpdate()
        SyncLock (dllThread)
            Monitor.Pulse(dllThread)
        End SyncLock
    End Sub

    Public Shared Sub Init()
        dllThread.IsBackground = True
        dllThread.Name = "DLL Exec THREAD"
        dllThread.Start()
        SyncLock (dllThread)
            While (thisUpdater Is Nothing)
                Monitor.Wait(dllThread)
            End While
        End SyncLock
        modGlobal.showMsg("thisUpdater getversion was " + thisUpdater.GetVersion().ToString())
    End Sub

End Class
