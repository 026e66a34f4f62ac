' Builds a one-line AT command text from four settable network properties, joined by commas after
' the "at+rsi_ipconf=" prefix.
Namespace EvveRex

Public Class RpIpConf
    Implements IRpCmd

    Public Property Gateway As String = "0"
    Public Property Subnet As String = "0"
    Public Property IP As String = "0"
    Public Property DhcpMode As Integer = 1

#Region "IRpCmd Members"

    ''' <summary>
    ''' Each call rebuilds the text from the current property values, so properties must be set
    ''' before calling, and later changes need a new call.
    ''' </summary>
    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_ipconf=")
        ' Field order is mode, IP, subnet, gateway. The defaults give "at+rsi_ipconf=1,0,0,0".
        aCmd.Append(DhcpMode).Append(",")
        aCmd.Append(IP).Append(",")
        aCmd.Append(Subnet).Append(",")
        aCmd.Append(Gateway)

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
