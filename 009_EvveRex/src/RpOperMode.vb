' Builds the at+rsi_opermode command text from the mode value and four feature bitmaps. They are
' appended as decimal numbers in this order: mode, feature, TCP/IP, custom, then extended custom.
Namespace EvveRex

Public Class RpOperMode
    Implements IRpCmd

    '*******Feature Selection Bit section**********
    Private ReadOnly _extCustomBmp As UInt32 = 10       '/* enable joyn */
    ''' <summary>
    ''' Bits 31, 12, 9 and 8 sum to 2147488512, which is held as UInt32 because bit 31 does not fit
    ''' a positive Int32.
    ''' </summary>
    Public Property CustomFeatureBitMap As UInt32 = (1UI << 31) + (1UI << 12) _
                                         + (1UI << 9) + (1UI << 8)
    ''' <summary>
    ''' Bits 10, 7, 2 and 1 give 1024+128+4+2 = 1158.
    ''' </summary>
    Public Property TcpIpFeatureBitMap As Int32 = (1 << 10) + (1 << 7) + (1 << 2) + _
                                    (1 << 1)
    Public Property FeatureBitMap As Int32 = (1 << 6)            '/*dhcp enable */
    Public Property OperMode As Int32 = 0
    '****************** End of Oper mode configuration ******************

#Region "IRpCmd Members"

    Public Function GetRpCmd() As String Implements IRpCmd.GetRpCmd

        Dim aCmd As New Text.StringBuilder("at+rsi_opermode=")
        ' With defaults the text is at+rsi_opermode=0,64,1158,2147488512,10.
        aCmd.Append(Me.OperMode).Append(",")

        aCmd.Append(Me.FeatureBitMap).Append(",")
        aCmd.Append(Me.TcpIpFeatureBitMap).Append(",")
        aCmd.Append(Me.CustomFeatureBitMap).Append(",")
        aCmd.Append(_extCustomBmp)

        Return aCmd.ToString

    End Function

#End Region
End Class

End Namespace
