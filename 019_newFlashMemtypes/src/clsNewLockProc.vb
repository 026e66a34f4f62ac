''' <summary>
''' Serves one new-style (flash) lock link: one thread per link runs the full update cycle
''' (NewUpdateForNewLocks) again and again while the link lives; its state shows in myControl and,
''' through curStat, in the "%I:" lines that clsTcpConn sends to the client that holds the lock.
''' </summary>
Friend Class clsNewLockProc
    Implements iClsLockProc

    ''' <summary>Set by a client's "P0" (and cleared by "P1"): the lock threads hold off.</summary>
    Public Shared masterDisable As Boolean

    <Flags>
    Public Enum updateCycleActions
        None = 0
        IgnoreCache = 1
    End Enum

    Public Structure updateCycleActType
        Public actions As updateCycleActions
        Public Function anyBits(a As updateCycleActions) As Boolean
            Return (actions And a) <> 0
        End Function
    End Structure

    ''' <summary>Marks the span of one update cycle in the log.</summary>
    Public Class DebugSnapshotManager
        Implements IDisposable
        Private ReadOnly started As DateTime = AdjNow()
        Public Sub Dispose() Implements IDisposable.Dispose
            showMsg(String.Format("Update cycle took {0:0.0}s", (AdjNow() - started).TotalSeconds))
        End Sub
    End Class

    Public myControl As New ctlNewLockConn
    Public myConnection As clsNewFlashConnection
    Private myThread As Threading.Thread

    Public ReadOnly Property curStat As ctlNewLockConn.myStat Implements iClsLockProc.curStat
        Get
            Return myControl.curStat
        End Get
    End Property

    ''' <summary>Takes a new lock link and starts its thread.</summary>
    Public Shared Sub StartMonitoredConnection(theComm As clsComm)
        If theComm Is Nothing Then Return
        Dim p As New clsNewLockProc
        p.myConnection = New clsNewFlashConnection(p, theComm)
        p.myThread = New Threading.Thread(AddressOf p.run)
        p.myThread.IsBackground = True
        p.myThread.Name = "NewLockProc " & theComm.commType
        p.myThread.Start()
    End Sub

    Private Sub run()
        ThreadName = "NewLock:" & myConnection.theComm.commType
        Try
            Dim nextCallIn As Integer
            While sysAlive AndAlso myConnection.theComm.commAlive
                If masterDisable Then
                    myControl.setStat(New ctlNewLockConn.myStat("DISABLED", 0, 0))
                    Threading.Thread.Sleep(1000)
                    Continue While
                End If
                nextCallIn = 0
                NewFullUpdateCycle(Me, myConnection, New updateCycleActType, nextCallIn)
                Threading.Thread.Sleep(Math.Max(nextCallIn, 1000))
            End While
        Catch ex As Exception
            showErrMsg("New lock thread ended: " & ex.ToString)
        Finally
            myControl.Die()
            myConnection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Would bring the lock's event log into the database, as jcLock.importMemLogs does for the
    ''' classic locks; the new locks' log records are in none of the files.
    ''' </summary>
    Public Shared Sub importMemLogs(theLock As clsNewFlash, pingProc As MethodInvoker)
        Throw New jxDataErr("Log format of the new locks is not in the files (" & theLock.lockDescString & ")")
    End Sub
End Class
