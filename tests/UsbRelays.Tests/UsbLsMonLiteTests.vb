''' <summary>
''' 017 UsbLsMonLite run as a program: the HID stand-in's device list points at a pseudo-terminal.
''' Reports in: 64 bytes (report ID, header, data); out: 63 bytes. Header: bit 6 channel, bits 0-5
''' count of data bytes; &amp;HFF marks an idle report.
''' </summary>
Public Class UsbLsMonLiteTests

    Private Shared Function Report(header As Byte, ParamArray data() As Byte) As Byte()
        Dim r(63) As Byte
        r(1) = header
        data.CopyTo(r, 2)
        Return r
    End Function

    Private Shared Function Hid(r As Relay) As String
        Return r.DevicePath & ",1C41,2001"
    End Function

    <Fact>
    Public Sub BridgesChannelOneToLockServAndEndsWhenLockServHangsUp()
        Using r As New Relay
            r.Start("UsbLsMonLite.exe", "-P" & r.Port & " -Tabc123", "HID_DEVICES", Hid(r))
            Using s = r.Accept()
                Dim expected = "USBTOKEN=abc123" & vbCr & "USB-HID" & vbCr
                Assert.Equal(expected, Encoding.ASCII.GetString(Relay.Receive(s, expected.Length)))

                r.LockWrites(Report(&H43, 5, 6, 7))
                Assert.Equal(New Byte() {5, 6, 7}, Relay.Receive(s, 3))

                s.Send(New Byte() {&H10, &H20})
                Dim out = r.LockReads(63)
                Assert.Equal(New Byte() {0, &H42, &H10, &H20, 0}, out.Take(5).ToArray())
            End Using
            Assert.True(r.Exited(10))
        End Using
    End Sub

    <Fact>
    Public Sub ChannelZeroDataDoesNotReachLockServ()
        Using r As New Relay
            r.Start("UsbLsMonLite.exe", "-P" & r.Port & " -Tabc123", "HID_DEVICES", Hid(r))
            Using s = r.Accept()
                Relay.Receive(s, ("USBTOKEN=abc123" & vbCr & "USB-HID" & vbCr).Length)
                r.LockWrites(Report(&H2, 1, 2))
                r.LockWrites(Report(&H41, 3))
                Assert.Equal(New Byte() {3}, Relay.Receive(s, 1))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UnitFallingSilentWhileIdleEndsTheRelay()
        Using r As New Relay
            r.Start("UsbLsMonLite.exe", "-P" & r.Port & " -Tabc123", "HID_DEVICES", Hid(r))
            Using s = r.Accept()
                r.LockWrites(Report(&HFF))
                Assert.True(r.Exited(5))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RebootReportGoesStraightToTheUnit()
        Using r As New Relay
            Environment.SetEnvironmentVariable("HID_DEVICES", Hid(r))
            Try
                Assert.True(UsbLsMonLite.impH.findHID())
                Dim reboot(62) As Byte
                Array.Copy(New Byte() {0, &H80, &HF7, 1, 1, 1, 0}, reboot, 7)
                UsbLsMonLite.impH.SendTest(reboot, 0, reboot.Length)
                Assert.Equal(reboot, r.LockReads(63))
            Finally
                Environment.SetEnvironmentVariable("HID_DEVICES", Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheDeviceItEndsWithoutCallingLockServ()
        Using r As New Relay
            r.Start("UsbLsMonLite.exe", "-P" & r.Port & " -Tabc123", "HID_DEVICES", "")
            Assert.True(r.Exited(20))
            Assert.False(r.LockServ.Pending())
        End Using
    End Sub

    <Fact>
    Public Sub SecondCopyIsRefusedWhileTheFirstHoldsTheLock()
        Using r As New Relay
            Dim conf As String = Nothing
            Assert.True(UsbLsMonLite.ExclusivityManager.GlobalAcquireOrHold(conf))
            Try
                r.Start("UsbLsMonLite.exe", "-P" & r.Port & " -Tabc123", "HID_DEVICES", Hid(r))
                Assert.True(r.Exited(20))
                Assert.False(r.LockServ.Pending())
            Finally
                UsbLsMonLite.ExclusivityManager.GlobalRelease()
            End Try
        End Using
    End Sub
End Class
