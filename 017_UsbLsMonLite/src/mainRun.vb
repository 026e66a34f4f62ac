''' <summary>
''' Entry point that runs the Windows Forms message loop on a new Form1.
''' </summary>
Public Module mainRun

    Public Sub Main()
        Dim f1 As New Form1
        Application.Run(f1)
    End Sub

End Module
