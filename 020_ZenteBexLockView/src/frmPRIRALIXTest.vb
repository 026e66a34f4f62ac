' Runs an operator through a scripted lock test, checking the database as each step is done. The
' test prepares access-right rows for the lock serial, then waits in turn for lock updates, USB
' connect and disconnect, and a fresh audit-trail entry. Only lock type 8, the first radio option,
' does anything. btn1 runs the whole sequence on the UI thread. Each wait is a polling loop in
' awaitEvent that pumps messages through DoEvents6, so btn2 or btnAbort can set bAbort and end the
' loop.
Imports DorteTia.VB6Library

Public Class frmPRIRALIXTest

    ''' <summary>
    ''' 0 means no supported type is selected; 8 is the only value any click handler acts on.
    ''' </summary>
    Dim testLT As Byte = 0      'lock type under test.
    ''' <summary>
    ''' Set by btn1 from txtLSN and then used in every SQL statement and in the lock-update wait.
    ''' </summary>
    Dim testLSN As String = ""
    ''' <summary>
    ''' These codes choose which polling loop awaitEvent runs.
    ''' </summary>
    Const EV_LOCK_UPDATE As Byte = 1
    Const EV_USB_CONN As Byte = 2
    Const EV_USB_DISCONN As Byte = 3
    Const EV_AT_UPDATE As Byte = 4
    Const EV_END As Byte = 5
    ''' <summary>
    ''' Set by btn2 or btnAbort while a wait is running; every polling loop checks it on each pass.
    ''' </summary>
    Dim bAbort As Boolean = False

    ''' <summary>
    ''' Sets testLT first, because the Select below depends on it; an unsupported choice hides all
    ''' buttons.
    ''' </summary>
    Private Sub LockTypeSelection(sender As Object, e As EventArgs) Handles RadioGroup1.SelectedIndexChanged
        SetLockType()
        lblStatus.Text = ""
        Select Case testLT
            Case 8
                initForOEM()
            Case Else
                SetVisibleControls(0)
                testLT = 0
                MessageBox.Show("Not supported (yet)...", "Sorry")
        End Select
    End Sub

    Private Sub SetLockType()
        ' EditValue 0 gives type 8, and any other value gives 0. For example, EditValue 1 gives
        ' testLT 0 and the "Not supported" message.
        Dim lt As Int16 = Convert.ToInt16(RadioGroup1.EditValue)
        If lt = 0 Then testLT = 8 Else testLT = 0
    End Sub

    Private Sub initForOEM()
        ' The default serial meets the 8-character minimum that btn1 enforces.
        txtLSN.Text = "9999999900000002"
        PreTestInit()
    End Sub

    ''' <summary>
    ''' Also called from btn1's Finally block, so every run ends with btn1 enabled and the
    ''' two-button layout restored.
    ''' </summary>
    Private Sub PreTestInit()
        EnableButton(1, True)
        Select Case testLT
            Case 8
                SetVisibleControls(2)
                lbl1.Text = "Button (re)starts test process..."
                lbl1b.Text = "Click this button BEFORE first connecting a lock under test."
                btn1.Text = "Click before connecting lock..."
                lbl2.Text = "Button ends the test process..."
                lbl2b.Text = "Click this button to abort testing."
                btn2.Text = "End Test Process"
            Case Else
                SetVisibleControls(0)
        End Select
    End Sub


    Private Sub EnableButton(btnNum As Integer, Optional bEnable As Boolean = True)
        ' The search includes nested containers; if no control matches, nothing happens.
        Dim ctrl() As Control = Me.Controls.Find("btn" & btnNum, True)
        If ctrl.Length > 0 Then ctrl(0).Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Hides all six button and label sets, then shows the first btnQty of them with their
    ''' secondary labels blanked. For example, 2 shows sets 1 and 2, 0 shows none, and anything
    ''' above 6 shows all six.
    ''' </summary>
    Private Sub SetVisibleControls(btnQty As Integer)
        'init:
        btn1.Visible = False : lbl1.Visible = False
        btn2.Visible = False : lbl2.Visible = False
        btn3.Visible = False : lbl3.Visible = False
        btn4.Visible = False : lbl4.Visible = False
        btn5.Visible = False : lbl5.Visible = False
        btn6.Visible = False : lbl6.Visible = False

        lbl1b.Visible = False
        lbl2b.Visible = False
        lbl3b.Visible = False
        lbl4b.Visible = False
        lbl5b.Visible = False
        lbl6b.Visible = False

        If btnQty > 0 Then btn1.Visible = True : lbl1.Visible = True : lbl1b.Text = "" : lbl1b.Visible = True
        If btnQty > 1 Then btn2.Visible = True : lbl2.Visible = True : lbl2b.Text = "" : lbl2b.Visible = True
        If btnQty > 2 Then btn3.Visible = True : lbl3.Visible = True : lbl3b.Text = "" : lbl3b.Visible = True
        If btnQty > 3 Then btn4.Visible = True : lbl4.Visible = True : lbl4b.Text = "" : lbl4b.Visible = True
        If btnQty > 4 Then btn5.Visible = True : lbl5.Visible = True : lbl5b.Text = "" : lbl5b.Visible = True
        If btnQty > 5 Then btn6.Visible = True : lbl6.Visible = True : lbl6b.Text = "" : lbl6b.Visible = True
    End Sub

    ''' <summary>
    ''' Each case sleeps between two DoEvents6 calls so the form can still handle clicks. An evType
    ''' with no matching case returns True at once.
    ''' </summary>
    Private Function awaitEvent(evType As Byte, Optional suppressStatus As Boolean = False) As Boolean
        'waits for completion of event type specified. Abort flag will ALSO terminate ths
        'This only returns False if Abort terminates the wait.
        bAbort = False
        btnAbort.Visible = True
        Try
            Select Case evType
                Case EV_END
                    If Not suppressStatus Then lblStatus.Text = "Await button click..."
                    Do While Not bAbort
                        VB6Methods.DoEvents6()
                        Threading.Thread.Sleep(500)
                        VB6Methods.DoEvents6()
                    Loop
                Case EV_LOCK_UPDATE
                    ' Called once for the same serial before the loop starts polling
                    ' LockIsCurrent.
                    SetUpdateTime(testLSN)
                    If Not suppressStatus Then lblStatus.Text = "Await lock UPDATE..."
                    Do While Not bAbort AndAlso Not LockIsCurrent(testLSN)
                        VB6Methods.DoEvents6()
                        Threading.Thread.Sleep(1000)
                        VB6Methods.DoEvents6()
                    Loop
                Case EV_AT_UPDATE
                    ' The timer runs only during this wait, and its Tick processes logs. The
                    ' Finally block turns it off again.
                    tmrProcessLog.Enabled = True
                    If Not suppressStatus Then lblStatus.Text = "Await Audit Trail..."
                    Dim sq As String = "SELECT COUNT(*) FROM EntryLog WHERE Username = '3333' AND StatusCode = 90"
                    Dim sl As String = "SELECT MIN(DATEDIFF(n,DateOfEntry,GETDATE())) FROM EntryLog WHERE Username = '3333' AND StatusCode = 90"

                    ' Keeps waiting while there is no matching row, or while the newest one is 3
                    ' or more minutes old. For example, a single row 5 minutes old keeps the loop
                    ' going; a row 1 minute old ends it.
                    Do While Not bAbort AndAlso (GetSqlScalar(sq) <= 0 OrElse GetSqlScalar(sl) >= 3)
                        VB6Methods.DoEvents6()
                        Threading.Thread.Sleep(1500)
                        VB6Methods.DoEvents6()
                    Loop
                Case EV_USB_CONN
                    If Not suppressStatus Then lblStatus.Text = "Await USB Connection..."
                    Do While Not bAbort AndAlso Not IsUsbAttached()
                        VB6Methods.DoEvents6()
                        Threading.Thread.Sleep(1000)
                        VB6Methods.DoEvents6()
                    Loop
                Case EV_USB_DISCONN
                    If Not suppressStatus Then lblStatus.Text = "Await USB Disconnection..."
                    Do While Not bAbort AndAlso IsUsbAttached()
                        VB6Methods.DoEvents6()
                        Threading.Thread.Sleep(1000)
                        VB6Methods.DoEvents6()
                    Loop
            End Select
        Catch ex As Exception
            ' Any exception in a wait is passed on to the caller with its details.
            Throw
        Finally
            ' Runs on normal exit, on abort and on a rethrown exception, so the timer, the status
            ' text and the abort button are always reset.
            tmrProcessLog.Enabled = False
            lblStatus.Text = ""
            btnAbort.Visible = False
        End Try
        ' False only when an abort ended the wait.
        Return Not bAbort
    End Function

    ''' <summary>
    ''' Adds one AccessRights row, with slot 99999 and all flags 0, for each active latch of
    ''' testLSN. A lock with no active latches gets no rows. Single quotes are doubled before they
    ''' go into the SQL.
    ''' </summary>
    Private Sub InsertUserAR(uName As String)
        Dim rs As DorteTia.LightODBC.ADORecordset
        Dim s As String
        Dim uID As Integer = GetUserIdFromName(uName)
        s = String.Format("SELECT LatchID FROM Latch WHERE Active = 1 AND LockSN = '{0}'", testLSN.Replace("'", "''"))
        rs = modGlobal.db.ExecuteQuery(s)
        Do While Not rs.EOF
            s = String.Format( _
            "INSERT INTO AccessRights (UserID,LockSN,SlotNum,Deleted,Completed,Changed,LatchID) Values({0},'{1}',{2},0,0,0,{3})", uID, testLSN.Replace("'", "''"), 99999, rs.Fields("LatchID").Value)
            modGlobal.db.ExecuteSqlNonQuery(s)
            rs.MoveNext()
        Loop
    End Sub

    Private Function clockReset() As Boolean
        'returns True if since p0 is 02, if within 5 sec of this test's init, the clock was just reset.
        Dim val As Integer
        ' Counts only entries logged within the last 5 seconds.
        Dim s As String = "SELECT COUNT(*) FROM EntryLog WHERE StatusCode = '02' AND DATEDIFF(s, DateOfEntry, GETDATE()) < 5"
        val = GetSqlScalar(s)
        clockReset = If(val > 0, True, False)
    End Function

    ''' <summary>
    ''' Each step blocks in awaitEvent; a False return shows a message and exits, and the Finally
    ''' block still resets the form.
    ''' </summary>
    Private Sub btn1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Dim s As String
        Try
            Select Case testLT
                Case 8
                    ' Thrown here so that the Catch below reports it like any other failure.
                    If txtLSN.Text.Length < 8 Then Throw New Data.ConstraintException("Invalid Lock Serial Number")
                    testLSN = PadString(txtLSN.Text, 16, "0", 0)
                    EnableButton(1, False)
                    lblStatus.Text = "Preparing Lock Image..."
                    'set the LockWas to bypass the first power-on connection check after init is completed.
                    s = String.Format("UPDATE lsLocks SET LockWas = '*' WHERE LockSN = '{0}'", testLSN.Replace("'", "''"))
                    modGlobal.db.ExecuteSqlNonQuery(s)
                    ' Clears existing rights so a rerun does not stack duplicate rows before the
                    ' inserts below.
                    s = String.Format("DELETE FROM AccessRights WHERE LockSN = '{0}'", testLSN.Replace("'", "''"))
                    modGlobal.db.ExecuteSqlNonQuery(s)

                    InsertUserAR("2222")
                    InsertUserAR("1234567890")
                    InsertUserAR("test_prox")

                    lbl1.Text = "Test in progress..."
                    lbl1b.Text = "Connect USB to Lock under test."


                    If Not awaitEvent(EV_LOCK_UPDATE) Then MessageBox.Show("Update Failed?", "Oops") : Exit Sub
                    lblStatus.Text = "Update COMPLETE"
                    lbl1b.Text = "Perform the required tests, then UNPLUG THE USB."

                    If Not awaitEvent(EV_USB_DISCONN) Then MessageBox.Show("Why didn't you disconnect the USB?", "Duh") : Exit Sub
                    ' User 3333 is added only after the first update and unplug, so its right can
                    ' only reach the lock through the wireless update that follows.
                    InsertUserAR("3333")

                    lbl1b.Text = "Please INITIATE WIRELESS UPDATE..."

                    If Not awaitEvent(EV_LOCK_UPDATE) Then MessageBox.Show("Update Failed?", "Oops") : Exit Sub
                    lblStatus.Text = "Update COMPLETE"
                    ' Removes rows with a future date before the audit-trail wait. Such a row
                    ' would give a negative minute difference and pass the under-3-minute check on
                    ' its own.
                    modGlobal.db.ExecuteSqlNonQuery("DELETE FROM EntryLog WHERE DateOfEntry > GETDATE()")

                    lbl1b.Text = "Open latch with User 3333 cred, then PLUG IN THE USB"

                    If Not awaitEvent(EV_USB_CONN) Then MessageBox.Show("No USB Connection Detected?", "Oops") : Exit Sub

                    lblStatus.Text = "USB DETECTED"
                    lbl1b.Text = "Wait... Verifying log entry..."

                    If Not awaitEvent(EV_AT_UPDATE) Then MessageBox.Show("Audit Trail Download Failed?", "Oops") : Exit Sub
                    ' Checked right after the audit trail arrives, so the 5-second window covers
                    ' entries from that download.
                    If clockReset() Then
                        MessageBox.Show("Clock appears to have lost time setting.", "Oops - FAIL")
                        Exit Sub
                    Else
                        lblStatus.Text = "VERIFIED Clock Time and 3333 Access logs"
                    End If

                    lbl1b.Text = "Verify Long Pin and Prox creds open the latch..."
                    ' Status is suppressed so the VERIFIED message stays shown during this wait.
                    If Not awaitEvent(EV_USB_DISCONN, True) Then MessageBox.Show("Why didn't you disconnect the USB?", "Duh") : Exit Sub
                    lbl1.Text = ""
                    lblStatus.Text = "TEST COMPLETE"
            End Select
        Catch ex As Exception
            ' This also catches exceptions rethrown by awaitEvent and the serial-length check.
            MessageBox.Show(ex.ToString & vbCrLf & "Gonna have to start over!", "OOPS")
        Finally
            PreTestInit()
            ' Cleared so a late abort click does not carry over into the next run.
            bAbort = False
        End Try
    End Sub

    Private Sub btn2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        Select Case testLT
            Case 8
                ' Sets the same flag as btnAbort.
                bAbort = True
        End Select
    End Sub

    Private Sub btn3_Click(sender As Object, e As EventArgs) Handles btn3.Click
        Select Case testLT
        End Select
    End Sub

    Private Sub btn4_Click(sender As Object, e As EventArgs) Handles btn4.Click
        Select Case testLT
        End Select
    End Sub

    Private Sub btn5_Click(sender As Object, e As EventArgs) Handles btn5.Click
        Select Case testLT
        End Select
    End Sub

    Private Sub btn6_Click(sender As Object, e As EventArgs) Handles btn6.Click
        Select Case testLT
        End Select
    End Sub

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        bAbort = True
    End Sub

    Private Sub tmrProcessLog_Tick(sender As Object, e As EventArgs) Handles tmrProcessLog.Tick
        ' Fires only while awaitEvent has the timer enabled in the audit-trail case.
        modLockServ.DoProcessLogs(True)
    End Sub

    Private Sub frmPRIRALIXTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Trims entries older than 10 days each time the form opens.
        modGlobal.db.ExecuteSqlNonQuery("DELETE FROM EntryLog WHERE DATEDIFF(d,DateOfEntry,GETDATE()) > 10")
    End Sub
End Class
