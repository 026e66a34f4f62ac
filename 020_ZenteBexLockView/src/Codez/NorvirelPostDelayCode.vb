' Lets the user set how many seconds the NorviRel module waits after the join command, kept in the
' INI setting RPJOINWAITSECS. The current value is read first and offered as the prompt's default.
' The typed value is then parsed, capped at 20 and written back.
Imports ZenteBex.LockView.Helpers

Namespace Codez
    Public Class NorvirelPostDelayCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "RPPJD"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return "NorviRel 'Post-Join-Delay'"
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return "Instructs the MCU processor to wait longer after issuing RP 'at+rsi_join='. Valid values between 0-20. 0 disables the wait."
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            ' A missing setting reads as "0", so the prompt then shows 0 as its default.
            Dim MyDelay As Int16 = Int16.Parse(lvSysParamUtil.clsSysParamUtil.GetIni("RPJOINWAITSECS", "0"))
            ' Cancel, or non-numeric or empty input, stores nothing, so the old value is kept.
            If Not Int16.TryParse(FormHelper.ModalInput("Enter 'Post-Join-Delay' seconds for RP WLAN. Enter 0 to disable waiting, valid values is between 1-20:", MyDelay), MyDelay) Then Return True
            ' Only the top of the range is capped: "35" is stored as 20. "40000" exceeds the Int16
            ' range, so it already fails Int16.TryParse above and stores nothing.
            If MyDelay > 20 Then MyDelay = 20
            lvSysParamUtil.clsSysParamUtil.SetIni("RPJOINWAITSECS", MyDelay)
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            Return False
        End Function
    End Class
End Namespace
