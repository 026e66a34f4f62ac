<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>005 usbLockServ run as a program: the FTDI stand-in's device list points at a pseudo-terminal.</summary>
Public Class UsbLockServTests

    Private Shared Function Adapter(r As Relay) As String
        ' 1C411004: the adapter that 005 opens at 115200 baud with XON/XOFF.
        Return "1C411004:" & r.DevicePath & ":FT7A\B:USB lock"
    End Function

    <Fact>
    Public Sub RelaysBytesBothWaysAfterTheTokenGreeting()
        Using r As New Relay
            r.Start("usbLockServ.exe", "-P" & r.Port & " -EXT -TQUJDRA==", "FTD2XX_DEVICES", Adapter(r))
            Using s = r.Accept()
                Dim expected = "USBTOKEN=QUJDRA==" & vbCr & "USB-" & r.DevicePath & ":FSN=FT7A\/B;Type=FT_DEVICE_UNKNOWN;Desc=USB lock" & vbCr
                Assert.Equal(expected, Encoding.ASCII.GetString(Relay.Receive(s, expected.Length)))

                r.LockWrites({1, 2, 3, &HF8, &HF0})
                Assert.Equal(New Byte() {1, 2, 3, &HF8, &HF0}, Relay.Receive(s, 5))

                s.Send(New Byte() {&H1C, 0, &HFF, 7})
                Assert.Equal(New Byte() {&H1C, 0, &HFF, 7}, r.LockReads(4))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EndsWhenLockServHangsUp()
        Using r As New Relay
            r.Start("usbLockServ.exe", "-P" & r.Port & " -EXT -TQUJDRA==", "FTD2XX_DEVICES", Adapter(r))
            Using s = r.Accept()
                Relay.Receive(s, 1)
            End Using
            Assert.True(r.Exited(30))
        End Using
    End Sub

    <Fact>
    Public Sub TokenThatIsNotBase64IsSentAsOops()
        Using r As New Relay
            r.Start("usbLockServ.exe", "-P" & r.Port & " -EXT -Tnot*base64", "FTD2XX_DEVICES", Adapter(r))
            Using s = r.Accept()
                Dim expected = "USBTOKEN=OOPS" & vbCr
                Assert.Equal(expected, Encoding.ASCII.GetString(Relay.Receive(s, expected.Length)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WithoutExtTheGreetingNamesOnlyThePort()
        Using r As New Relay
            r.Start("usbLockServ.exe", "-P" & r.Port & " -TQUJDRA==", "FTD2XX_DEVICES", Adapter(r))
            Using s = r.Accept()
                Dim expected = "USB-" & r.DevicePath & vbCr
                Assert.Equal(expected, Encoding.ASCII.GetString(Relay.Receive(s, expected.Length)))
                r.LockWrites({9})
                Assert.Equal(New Byte() {9}, Relay.Receive(s, 1))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WithoutAnAdapterItEndsItselfWithoutCallingLockServ()
        Using r As New Relay
            r.Start("usbLockServ.exe", "-P" & r.Port & " -EXT", "FTD2XX_DEVICES", "")
            Assert.True(r.Exited(30))
            Assert.False(r.LockServ.Pending())
        End Using
    End Sub
End Class
