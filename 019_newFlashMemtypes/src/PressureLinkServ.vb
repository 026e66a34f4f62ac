''' <summary>
''' Shows a message in a modal window built in code, with a QUIT button and an optional countdown
''' that closes it, and keeps a fixed-size ring of recent text lines readable oldest first. show
''' builds a CrashBox and calls doShow, which blocks in ShowDialog until the button or timer closes
''' the form, then disposes and clears the controls. Each one-second tick lowers timeLimit and
''' rewrites the title. Append and getAll lock the same array, so writes and reads never interleave.
''' </summary>
Class CrashBox
    ''' <summary>
    ''' Capacity 100, so the 101st Append overwrites the first line.
    ''' </summary>
    Public Shared lastLogLines As New lastLinesLogger(100)

    Dim WithEvents ff As Form
    Dim WithEvents tt As TextBox
    Dim WithEvents bb As Button
    Dim WithEvents tim As Timer
    Dim msg As String
    Dim title As String
    Dim timeLimit As Integer

    Private Sub New(newMsg As String, newTitle As String, durationSeconds As Integer)
        msg = newMsg
        title = newTitle
        timeLimit = durationSeconds
    End Sub

    Public Sub updateTitle()
        If (ff Is Nothing) Then
            Return
        End If

        If (timeLimit > 0) Then
            ' For example, timeLimit 90 gives title + "-- exit in 00:01:30".
            ff.Text = title + "-- exit in " + TimeSpan.FromSeconds(timeLimit).ToString()
        Else
            ff.Text = title
        End If
    End Sub

    Public Sub doShow()
        ff = New Form
        updateTitle()
        ff.Width = 800
        tt = New TextBox
        tt.Parent = ff
        tt.Dock = DockStyle.Fill
        tt.Multiline = True
        tt.Text = msg
        tt.ReadOnly = True
        tt.BackColor = Color.FromArgb(128, 64, 255)
        tt.ForeColor = Color.FromArgb(64, 0, 128)
        tt.ScrollBars = ScrollBars.Vertical

        bb = New Button
        bb.Parent = ff
        bb.Dock = DockStyle.Bottom
        bb.Text = "QUIT"

        ' With zero or negative duration no timer exists, so only QUIT closes the window.
        If timeLimit > 0 Then
            tim = New Timer()
            tim.Interval = 1000
            tim.Enabled = True
        End If

        ' Cleanup below runs only after the dialog closes.
        ff.ShowDialog()
        ff.Dispose()
        ff = Nothing
        bb = Nothing
        tt = Nothing
        If tim IsNot Nothing Then
            tim.Stop()
            tim.Dispose()
        End If
        tim = Nothing
    End Sub

    Public Shared Sub show(st As String, title As String, durationSeconds As Integer)
        Dim mr As New CrashBox(st, title, durationSeconds)
        mr.doShow()
    End Sub

    Private Sub bb_Click(sender As Object, e As EventArgs) Handles bb.Click
        ff.Close()
    End Sub

    Private Sub tim_Tick(sender As Object, e As EventArgs) Handles tim.Tick
        If timeLimit > 0 Then
            tim.Interval = 1000
            timeLimit -= 1
            If (timeLimit = 0) Then
                ff.Close()
            End If
            updateTitle()
        End If
    End Sub

End Class

Class lastLinesLogger
    Dim Dat() As String
    Dim Size As Integer
    Dim NextWrite As Integer
    Dim wrapped As Boolean

    Public Sub New(sz As Integer)
        Size = sz
        ' Gives exactly sz slots, indices 0 to sz-1.
        ReDim Dat(sz - 1)
    End Sub

    Public Sub Append(st As String)
        SyncLock (Dat)
            Dat(NextWrite) = st
            NextWrite += 1
            ' From here on NextWrite points at the oldest line.
            If (NextWrite >= Size) Then
                NextWrite = 0
                wrapped = True
            End If
        End SyncLock
    End Sub

    Public Function getAll() As String()
        Dim ret() As String

        SyncLock (Dat)
            If (wrapped) Then
                ReDim ret(Size - 1)
                Dim ofs As Integer
                For i = 0 To Size - 1
                    ' Size 4, NextWrite 1 reads slots 1, 2, 3, 0.
                    ofs = (i + NextWrite) Mod Size
                    ret(i) = Dat(ofs)
                Next
            Else
                ' With nothing written this is ReDim ret(-1), an empty array.
                ReDim ret(NextWrite - 1)
                For i = 0 To NextWrite - 1
                    ret(i) = Dat(i)
                Next
            End If
        End SyncLock

        Return ret
    End Function

    Public Overrides Function ToString() As String
        Return String.Join(vbCrLf, (getAll))
    End Function

End Class
