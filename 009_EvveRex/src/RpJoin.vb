' Builds the at+rsi_join command text for the network named by Ssid, using the set data rate,
' power level and security mode.
Namespace EvveRex

Public Class RpJoin
    Implements IRpCmd

    Public Property SecurityMode As Integer = 0
    Public Property PowerLevel As Integer = 2
    Public Property DataRate As Integer = 0
    Public Property Ssid As String = ""

#Region "IRpCmd Members"

    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_join=")
        ' Ssid starts empty, so with defaults the text is at+rsi_join=,0,2,0.
        aCmd.Append(Me.Ssid).Append(",")
        aCmd.Append(Me.DataRate).Append(",")
        aCmd.Append(Me.PowerLevel).Append(",")
        aCmd.Append(Me.SecurityMode)

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
