''' <summary>
''' Sends one typed command over a wireless link, reporting progress and the outcome in the status
''' label. Each run connects, sends, then disconnects. A flag set only during the connect step
''' blocks closing the form, and the shared open flag is set on load and cleared once the close goes
''' ahead.
''' </summary>
Friend Class frmCmdConnOne
    Private bConnecting As Boolean

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    Private Sub cmdRun_Click(sender As Object, e As EventArgs) Handles cmdRun.Click

        bConnecting = True
        lblStatus.Text = "Connecting..."
        If ConnectToWirelessRadio(Me) = False Then
            lblStatus.Text = "Connection FAILED!"
            ' Disconnects even after a failed connect.
            DisconnectFromWireless(Me)
            bConnecting = False
            Exit Sub
        End If
        bConnecting = False

        ' Either outcome shows the form's Tag after the send.
        If SendWirelessCommand(Me, txtCmd.Text, "", False, True, "") = True Then
            lblStatus.Text = "Result: " & FormatTag(Me.Tag)

        Else
            lblStatus.Text = "Failed! " & FormatTag(Me.Tag)


        End If

        DisconnectFromWireless(Me)

    End Sub

    Private Sub frmCmdConnOne_Load() Handles MyBase.Load
        bConnecting = False
        IsCmdConnOneOpen = True
    End Sub

    Private Sub frmCmdConnOne_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If bConnecting = True Then
            ' Refuses to close mid-connect.
            e.Cancel = True
            Exit Sub
        End If

        IsCmdConnOneOpen = False
    End Sub

    Private Sub txtCmd_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCmd.KeyPress
        ' Typing clears the previous result.
        lblStatus.Text = ""
    End Sub
End Class
