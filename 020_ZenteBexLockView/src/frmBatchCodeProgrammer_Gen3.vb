''' <summary>
''' The Gen3 batch code programmer window (its designer and code were missing): what its callers
''' use. While it is open, ModTCP hands lock replies to its Tag (IsBcpOpen); PrintThisLabel prints
''' a lock's serial number and assembly on the printer, for BcpForm.
''' </summary>
Friend Class frmBatchCodeProgrammer_Gen3
    Inherits DorteTia.VB6Library.VB6Form

    Public Sub New()
        Text = "Batch Code Programmer"
        ClientSize = New Size(400, 120)
    End Sub

    Private Sub MeLoad() Handles Me.Load
        IsBcpOpen = True
    End Sub

    Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsBcpOpen = False
    End Sub

    Public Sub PrintThisLabel(serialNumber As String, assembly As String)
        Printer6.PrintLine("Serial: " & serialNumber)
        If assembly <> "" Then Printer6.PrintLine("Assembly: " & assembly)
        Printer6.EndDoc()
    End Sub
End Class
