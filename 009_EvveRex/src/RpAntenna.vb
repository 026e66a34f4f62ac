' Builds the at+rsi_antenna command text from an antenna selection and two gain values. Each new
' instance takes its starting gains from GetIni under the keys 2GG and 5GG.
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil

Namespace EvveRex

Public Class RpAntenna
    Implements IRpCmd

    Public Const DefaultGain As String = "3"
    ''' <summary>
    ''' Integer.Parse throws a FormatException if the text it gets back is not a whole number.
    ''' </summary>
    Public Property FiveGhzGain As Integer = Integer.Parse(GetIni("5GG", DefaultGain))
    Public Property TwoGhzGain As Integer = Integer.Parse(GetIni("2GG", DefaultGain))
    Public Property AntennaSel As Integer = 0

#Region "IRpCmd Members"

    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_antenna=")

        ' If the selection is 0 and both gains are 3, the result is at+rsi_antenna=0,3,3.
        aCmd.Append(Me.AntennaSel).Append(",")
        ' The gains come from TwoGhzGain and FiveGhzGain, 2GG before 5GG.
        aCmd.Append(Me.TwoGhzGain).Append(",")
        aCmd.Append(Me.FiveGhzGain)

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
