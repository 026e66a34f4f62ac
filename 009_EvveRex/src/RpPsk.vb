' Builds the at+rsi_psk command text from a key type, the key and Psk, and changes the type when
' the key length calls for it.
Namespace EvveRex

Public Class RpPsk
    Implements IRpCmd

    Public Property Psk As String = ""
    Public Property TheKey As String = ""
    Public Property KeyType As Integer = 1

#Region "IRpCmd Members"

    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_psk=")

        ' A 64-character key sets KeyType to 2, and that change stays on the object for later
        ' calls.
        If TheKey.Length = 64 Then
            KeyType = 2
        End If

        aCmd.Append(KeyType).Append(",")

        ' Only type 4 adds the key length, so key abc gives 4,3,abc, followed by Psk.
        If KeyType = 4 Then
            aCmd.Append(TheKey.Length.ToString).Append(",")
        End If

        aCmd.Append(TheKey).Append(",")
        aCmd.Append(Psk)

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
