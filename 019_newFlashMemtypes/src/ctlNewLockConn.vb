Imports System.Drawing, System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Threading

Friend Class ctlNewLockConn
    Public Event menuChosen(sender As Object, e As menuChosenEventArgs)

    Public Class menuChosenEventArgs
        Public name As String
        Public Sub New(name As String)
            Me.name = name
        End Sub
    End Class

    ''' <summary>
    ''' Immutable status. Change it by replacing the whole object through setStat.
    ''' </summary>
    Friend Class myStat
        Public ReadOnly st As String
        Public ReadOnly max As Integer
        Public ReadOnly cur As Integer
        Public Sub New(st As String, cur As Integer, max As Integer)
            Me.st = st
            Me.cur = cur
            Me.max = max
        End Sub
    End Class


#Region " Things to call"

    ' call this to remove this instance.
    Public Sub Die()
        ' Only sets a flag. The timer tick does the shrinking and disposal on the UI thread.
        dieRequested = True
    End Sub

    ' call this to display the given new status in the usual manner (even while keeping the same top-message) 
    Public Sub setStat(newStat As myStat)
        curStat = newStat
        reqUpdate()
    End Sub

#End Region

    Friend curStat As myStat
    Friend topMsg As String

    Private Sub ProgressBar1_Click(sender As Object, e As EventArgs) Handles ProgressBar1.Click
        Dim me2 As MouseEventArgs = CType(e, MouseEventArgs)
        If (me2.Button = MouseButtons.Left) Then
            pb1LeftClick = AdjDateTime.AdjNow
        Else
            If (me2.Button = MouseButtons.Right) Then
                ' A right click raises the packet-log request only within 500 ms of a left click.
                ' A right click on its own fails, since pb1LeftClick starts at DateTime.MinValue.
                If (AdjDateTime.AdjNow - pb1LeftClick).TotalMilliseconds < 500 Then

                    RaiseEvent menuChosen(Me, New menuChosenEventArgs("*PACKETLOG"))

                End If
            End If
        End If
    End Sub
    Private drawnStat As myStat
    Private drawnTopMsg As String
    Private pendingCommand As String
    Private updatePending As Integer
    Private pb1LeftClick As DateTime


    Public Sub reqUpdate()
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
        ' Only the caller that flips the flag from 0 to 1 queues doUpdate. Later calls are skipped
        ' until doUpdate clears it, so a burst of setStat calls causes one redraw.
        If Interlocked.Exchange(updatePending, 1) = 1 Then Exit Sub
        Try
            Me.BeginQInvoke(New MethodInvoker(AddressOf doUpdate))
        Catch ex As Exception
            Interlocked.CompareExchange(updatePending, 2, 0)
        End Try
    End Sub

    Public Sub doUpdate()
        If (Me.IsDisposed) Then
            Me.TextBox2.Text = "OOPS"
            Me.TextBox2.Refresh()
            Me.Show()
        End If

        If Me.IsDisposed Then Exit Sub

        ' The flag is cleared before the comparison, so a setStat arriving during the redraw
        ' queues a fresh update.
        updatePending = 0

        ' This compares by reference. setStat must pass a new myStat to trigger a redraw, even
        ' when the values are equal.
        If curStat Is drawnStat And topMsg = drawnTopMsg Then Return      ' nothing to do. A common entry.

        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf doUpdate))
            Exit Sub
        End If

        drawnStat = curStat
        If drawnStat Is Nothing Then
            drawnStat = New myStat("", 0, 0)
        End If

        drawnTopMsg = topMsg

        If (Not TextBox1.Text = drawnTopMsg) Then
            TextBox1.Text = drawnTopMsg
            TextBox1.Refresh()
        End If

        If (Not TextBox2.Text = drawnStat.st) Then
            TextBox2.Text = drawnStat.st
            TextBox2.Refresh()
        End If

        ' A negative max shows an empty bar.
        If drawnStat.max < 0 Then
            If (Not ProgressBar1.Maximum = 0) Then
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = 0
                ProgressBar1.Refresh()
            End If
        Else
            If (Not ProgressBar1.Maximum = drawnStat.max) Then
                ' Value is reset before Maximum changes so the old Value never exceeds the new
                ' Maximum. cur must lie between 0 and max, or the Value setter throws.
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = drawnStat.max
                ProgressBar1.Value = drawnStat.cur
                ProgressBar1.Refresh()
            Else
                If (Not ProgressBar1.Value = drawnStat.cur) Then
                    ProgressBar1.Value = drawnStat.cur
                    ProgressBar1.Refresh()
                End If
            End If
        End If
        Select Case pendingCommand
            Case Nothing
                If (Not theMenu.Enabled) Then
                    theMenu.Enabled = True
                End If
                If (Not theMenu.Text = "ACTION") Then
                    theMenu.Text = "ACTION"
                End If
            Case Else
                If (Not pendingCommand = theMenu.Text) Then
                    theMenu.Text = pendingCommand
                    theMenu.Enabled = False
                End If
        End Select
    End Sub

    Private WithEvents tmr As Windows.Forms.Timer

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        tmr = New Windows.Forms.Timer()
        tmr.Interval = 100
        tmr.Enabled = True


        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private dieRequested As Boolean
    Private dying As Boolean
    Private dieTime As DateTime
    Public Sub timeTick(sender As Object, e As EventArgs) Handles tmr.Tick
        If Me.IsDisposed AndAlso tmr IsNot Nothing Then tmr.Dispose() : tmr = Nothing

        If (dieRequested AndAlso Not dying) Then
            ' Height 60 gives 60*20+500 = 1700 ms. The tile stays full height for 500 ms, then
            ' loses one pixel per 20 ms.
            dieTime = AdjDateTime.Now.AddMilliseconds(Me.Height * 20 + 500)

            dying = True
            Me.BackColor = Color.Red
        End If
        If (dying) Then
            If tmr IsNot Nothing Then tmr.Interval = 20
            Dim newHeight As Integer = (dieTime - AdjDateTime.AdjNow).TotalMilliseconds / 20
            If newHeight < 0 Then Me.Dispose() : Exit Sub
            If newHeight < Me.Height Then
                Me.Height = newHeight
            End If
        End If
    End Sub
End Class
