' Installs process-wide crash handlers and decides what happens when an exception escapes.
' addCrashHandler attaches one handler for Windows Forms thread exceptions and one for AppDomain
' unhandled exceptions, and mgrForm's constructor calls it. The AppDomain handler sets
' mgrForm.quit, and for some serial-port disposal failures it waits for mgrForm.didQuit before
' returning. The application-framework handler lets the user choose, through a Retry/Cancel box,
' whether the application keeps running.
Namespace My
Partial Friend Class MyApplication
    Public Shared FatalOopsMsg As String
    <ThreadStatic()> _
    Public Shared ThreadName As String

    Private Shared handlerInstalled As Boolean
    Private Shared eventAddRemoveLock As New Object
    ''' <summary>
    ''' The lock and the handlerInstalled flag make repeat or concurrent calls return early, so each
    ''' handler is attached at most once per process.
    ''' </summary>
    Public Shared Sub addCrashHandler()
        SyncLock eventAddRemoveLock
            If handlerInstalled Then
                Return
            End If
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf q_ThreadException
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf q_UnhandledException
            handlerInstalled = True
        End SyncLock
    End Sub

    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        Try
            Dim err As Exception = e.Exception
            ' Retry clears ExitApplication so the application framework keeps running; Cancel, or
            ' an exception from MsgBox, leaves the default exit in place.
            If MsgBox(FatalOopsMsg, MsgBoxStyle.RetryCancel, "ERROR") = MsgBoxResult.Retry Then
                e.ExitApplication = False
            End If
        Catch ex2 As Exception
        End Try
    End Sub
    Private Shared Sub q_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Dim kth As String = e.Exception.StackTrace.ToString
    End Sub

    Private Shared Sub q_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim ex As String = e.ExceptionObject.ToString
        ' Setting quit makes the worker loops in mgrForm and its timer start shutting down.
        usbLockServ.mgrForm.quit = True
        If (ex.Contains("FNORD")) OrElse _
         (ex.Contains("System.IO.Ports.SerialStream.EventLoopRunner.WaitForCommEvent") AndAlso _
         ex.Contains("System.ObjectDisposedException: Safe handle has been closed")) Then
            ' The wait is at most 150 × 100 ms = 15 s, plus 200 ms more, and ends early once the
            ' form's FormClosed handler sets didQuit.
            For i = 1 To 150
                System.Threading.Thread.Sleep(100)
                If usbLockServ.mgrForm.didQuit Then Exit For
            Next
            System.Threading.Thread.Sleep(200)
        End If
    End Sub

End Class
End Namespace
