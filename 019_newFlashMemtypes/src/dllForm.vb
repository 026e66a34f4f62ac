' Opens a test dialog on its own thread; the dialog's button starts the lock update machinery.
' showInNewThread builds the form and can ask for STA on the new thread, showing the outcome in
' the title. It then starts the thread, which shows the dialog modally and disposes the form once
' it closes.
Imports System.Threading

Partial Class dllForm

    Public Sub showInNewThreadProc()
        theButton.Parent = Me
        theButton.Text = "DLL test"
        ShowDialog()
        Dispose()
    End Sub

    Public Shared Sub showInNewThread(STA As Boolean)
        Dim newForm As New dllForm()
        Dim newThread As New Threading.Thread(AddressOf newForm.showInNewThreadProc)
        newThread.Name = "DLL FormThread"
        If STA Then
            Dim trySetResult As Boolean = newThread.TrySetApartmentState(ApartmentState.STA)
            newForm.Text = "trySetResult=" + trySetResult.ToString()
        Else
            newForm.Text = "Non-STA"
        End If
        newThread.Start()
    End Sub

    ''' <summary>
    ''' Clicking first blocks until dllThreadThing's background thread has built its updater. It
    ''' then starts the clsLockviewInterface worker on an STA thread and runs the test calls on this
    ''' UI thread.
    ''' </summary>
    Private Sub theButton_Click(sender As Object, e As EventArgs) Handles theButton.Click
        modGlobal.showEvtMsg("Handling button!")
        Try
            dllThreadThing.Init()

            Dim dllThread As New System.Threading.Thread(AddressOf clsLockviewInterface.lockviewInterfaceProc)
            Dim trySetResult As Boolean = dllThread.TrySetApartmentState(ApartmentState.STA)
            modGlobal.showMsg("trySetResult=" + trySetResult.ToString())
            dllThread.Name = "DLL Runner Thread"
            dllThread.Start()
            modGlobal.showEvtMsg("Started lvUpdate DLL thread")

            clsLockviewInterface.TestAddingNumbers()
            modGlobal.showEvtMsg("Handled button")
        Catch ex As Exception
            modGlobal.showErrMsg("Button failed: " + ex.ToString)
            modGlobal.showEvtMsg("Aborted button")
        End Try
    End Sub
End Class
