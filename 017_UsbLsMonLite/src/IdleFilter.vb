''' <summary>
''' While it has nothing to do, the unit keeps sending reports with &amp;HFF in byte 1; those mark it
''' idle and any other report marks it busy. Nothing is swallowed, so idle reports still count as
''' received and keep the link alive. Stays linked for good.
''' </summary>
Public Class IdleFilter : Implements hidInterface.PacketRxFilter
    Public Function ExaminePacket(dat() As Byte, ofs As Integer, length As Integer, ByRef swallowPacket As Boolean) As Boolean Implements hidInterface.PacketRxFilter.ExaminePacket
        If length >= 2 Then usbsockHandler.unitReportsIdle = (dat(ofs + 1) = &HFF)
        Return True
    End Function
End Class
