''' <summary>
''' The lock server's shared state: its message outlets (shown in frmStart and written to the
''' LockServ log), the queue that carries lock traffic to the TCP clients, and the database string.
''' </summary>
Public Module modGlobal
    Public Const CTRL_R As String = ChrW(18)
    Public Const CTRL_X As String = ChrW(24)
    Public Const CTRL_BACKSLASH As String = ChrW(28)

    ''' <summary>Messages to and from the lock threads; every clsTcpConn reads it.</summary>
    Public mainServQueue As New clsQueue(Of clsServQueueInfo)
    ''' <summary>Lines waiting for frmStart's message list.</summary>
    Public msgQueue As New clsQueue(Of String)

    ''' <summary>False once the server is shutting down; the comm threads end on it.</summary>
    Public sysAlive As Boolean = True
    Public quitRequested As Boolean

    ''' <summary>What the present thread serves, for the messages it writes.</summary>
    <ThreadStatic> Public ThreadName As String

    ''' <summary>SqlClient connection string of the program's database, from the settings of the DSN that Config.ini names; its password is stored encoded, as 022 reads it.</summary>
    Public ReadOnly Property ConnectString2 As String
        Get
            Return String.Format("Server={0};Database={1};uid={2};pwd={3}", clsSysParamUtil.GetDatabaseServer(),
                                 clsSysParamUtil.GetDatabaseName(), clsSysParamUtil.GetDatabaseUser(), ZenteBex.lvupdate.LvuUtility.decodeString(clsSysParamUtil.GetDatabasePassword()))
        End Get
    End Property

    Public Sub showMsg(ByVal st As String)
        msgQueue.write(AdjNow().ToString("HH:mm:ss ") & st)
    End Sub

    Public Sub showEvtMsg(ByVal st As String)
        showMsg("EVT " & st)
        clsAppLogging.LogToFile(st, clsAppLogging.SOURCE_APP.LockServ)
    End Sub

    Public Sub showErrMsg(ByVal st As String)
        showMsg("ERR " & st)
        clsAppLogging.LogToFile("ERROR " & st, clsAppLogging.SOURCE_APP.LockServ)
    End Sub

    Public Sub updateMsg(ByVal st As String)
        frmWait.updateMsg(st)
    End Sub

    ''' <summary>Database time (the adjusted local clock the rest of the server uses).</summary>
    Public Function dbNow() As DateTime
        Return AdjNow()
    End Function
End Module

''' <summary>What a clsServQueueInfo carries: from a lock to the clients, to the locks, or a note.</summary>
Public Enum enumServQueueMsg
    NullMsg
    fromLocks
    toLocks
End Enum

''' <summary>The present thread's description, set by the lock threads for crash reports.</summary>
Public Class CurrentThreadInfoHolder
    <ThreadStatic> Public Shared currentThreadInfo2 As String
End Class
