' Builds the at+rsi_eap command text from the EAP method, inner method, user id and password
' properties, in that order.
Namespace EvveRex

Public Class RpEap
    Implements IRpCmd

    '(e.g. AT+RSI_EAP=eap_method,inner_method,user_id,user_pwd,def_eap_type.

    Public Property UserPw As String = "Undefined"
    Public Property UserId As String = "Undefined"
    Public Property InnerMethod As String = "MSCHAPV2"
    Public Property EapMethod As String = "TLS"

#Region "IRpCmd Members"

    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_eap=")
        aCmd.Append(EapMethod).Append(",")
        aCmd.Append(InnerMethod).Append(",")
        aCmd.Append(UserId).Append(",")
        ' The last field is always 0, so with defaults the text is
        ' at+rsi_eap=TLS,MSCHAPV2,Undefined,Undefined,0.
        aCmd.Append(UserPw).Append(",0")

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
