''' <summary>
''' The cycle count window (its designer and code were missing): what its callers use. While it is
''' open (IsCycleCountOpen) ModTCP calls ShowConnectedLock when a lock connects, which shows that
''' lock's name and serial number.
''' </summary>
Friend Class frmCycleCount
    Inherits DorteTia.VB6Library.VB6Form

    Private ReadOnly _lblLock As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        Text = "Cycle Count"
        ClientSize = New Size(400, 120)
        Controls.Add(_lblLock)
    End Sub

    Private Sub MeLoad() Handles Me.Load
        IsCycleCountOpen = True
    End Sub

    Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsCycleCountOpen = False
    End Sub

    Public Sub ShowConnectedLock()
        Dim serNum As String = ModTCP.GetConnectedLsn("Multiple locks are connected.", True)
        If Len(serNum) = 16 Then _lblLock.Text = GetLockName(serNum, False) & " : Serial " & serNum
    End Sub
End Class
