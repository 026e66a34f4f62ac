' Builds the at+rsi_cert command text, which either deletes a certificate or loads one with its
' type, length and password.
Namespace EvveRex

Public Class RpCert
    Implements IRpCmd

    Public Property CertLen As Integer = 0
    Public Property TheCert As String = "0"
    Public Property Password As String = "0"
    Public Property CertType As Integer = 1

#Region "IRpCmd Members"

    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_cert=")

        ' A CertType of 0 ignores every other property and yields at+rsi_cert=0.
        If CertType = 0 Then
            ' delete cert

            aCmd.Append("0")

        Else
            '(e.g. AT+RSI_CERT=cert_type,cert_len,password,certificate
            aCmd.Append(CertType).Append(",")
            ' CertLen is sent exactly as set, because nothing here checks it against the length of
            ' TheCert.
            aCmd.Append(CertLen).Append(",")
            aCmd.Append(Password).Append(",")
            aCmd.Append(TheCert)
        End If

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
