''' <summary>
''' Splits the HID link into two byte channels. In a report, byte 0 is the report ID and byte 1 the
''' header: below &amp;H80 it carries channel data, bit 6 the channel and bits 0-5 the count of data
''' bytes that follow from byte 2. Headers from &amp;H80 up are the unit's own commands and replies
''' (&amp;H80 with F8 nudge, F7 reboot; &amp;HFF idle) and are left to others.
''' </summary>
Public Class usbSockMaster : Implements hidInterface.PacketRxFilter
    Private Const reportLength As Integer = 63
    Private ReadOnly intf As hidInterface
    Private ReadOnly socks() As usbsockHandler = {New usbsockHandler(0), New usbsockHandler(1)}
    Public rxEventCount As Integer

    Public Sub New(hid As hidInterface)
        intf = hid
    End Sub

    Public Function getSock(n As Integer) As usbsockHandler
        Return socks(n)
    End Function

    ''' <summary>Hands channel data to its socket; the report still counts as received.</summary>
    Public Function ExaminePacket(dat() As Byte, ofs As Integer, length As Integer, ByRef swallowPacket As Boolean) As Boolean Implements hidInterface.PacketRxFilter.ExaminePacket
        If length < 2 OrElse dat(ofs + 1) >= &H80 Then Return True
        Dim n = Math.Min(dat(ofs + 1) And &H3F, length - 2)
        socks((dat(ofs + 1) >> 6) And 1).fromUsb(dat, ofs + 2, n)
        Threading.Interlocked.Increment(rxEventCount)
        Return True
    End Function

    ''' <summary>Sends one report of waiting bytes for each channel; pollResult tells whether any went.</summary>
    Public Sub sockPoll(ByRef pollResult As Boolean)
        pollResult = False
        For Each s In socks
            Dim b = s.takeForUsb(reportLength - 2)
            If b Is Nothing Then Continue For
            Dim rpt(reportLength - 1) As Byte
            rpt(1) = CByte((s.Channel << 6) Or b.Length)
            Array.Copy(b, 0, rpt, 2, b.Length)
            ezLogger.logRxTx("Tx" & s.Channel, rpt, 0, 2 + b.Length)
            intf.WritePacket(rpt, 0, reportLength)
            pollResult = True
        Next
    End Sub
End Class
