''' <summary>
''' Progress bar pieces that InitPBar/SetPBar/ClosePBar (modGlobal.6.vb) lack and their callers use.
''' </summary>
Module modProgressBar
    ''' <summary>SetPBar(lvBarStyle.Increment) moves the bar one step (SetPBar's "-91: no value").</summary>
    Public Enum lvBarStyle
        Increment = -91
    End Enum

    ''' <summary>Pause in milliseconds between the steps of a short progress bar, so each shows.</summary>
    Public Const SlpTmr As Integer = 100

    ''' <summary>The progress text in the status bar, as InitPBar writes it.</summary>
    Public Sub SetPBarLabel(ByVal txt As String)
        If IsUnloading Then Exit Sub
        frmMain.StatusBar.Panels(2).Text = txt
        frmMain.StatusBar.Refresh()
    End Sub
End Module
