Public Class EvveRexTests

    Private Shared Function Hex(text As String) As String
        Return String.Concat(text.Select(Function(c) AscW(c).ToString("X2")))
    End Function

    <Fact>
    Public Sub JoinSequenceCarriesTheSsidAndPskSettings()
        clsSysParamUtil.SetIni("RPJOINWAITSECS", "0")
        Dim rel As New NorviRel()
        rel.Join.Ssid = "ward3"
        rel.Join.SecurityMode = 2
        rel.Psk.Psk = "s3cret"
        Dim seq = rel.GetPicJoinString()
        Assert.Contains(Hex("at+rsi_psk=1,,s3cret" & vbCr & vbLf), seq)
        Assert.Contains(Hex("at+rsi_join=ward3,0,2,2" & vbCr & vbLf), seq)
        Assert.True(seq.IndexOf(Hex("at+rsi_psk=")) < seq.IndexOf(Hex("at+rsi_join=")))
        Assert.EndsWith(Hex(vbCr & vbLf & "ÿòEþÿñ" & ChrW(0) & ChrW(15) & "ÿû" & ChrW(6)), seq)
    End Sub

    <Fact>
    Public Sub WithoutSocketTheSequenceEndsAfterIpConfAndTheWaitIsCapped()
        clsSysParamUtil.SetIni("RPJOINWAITSECS", "30")
        Dim rel As New NorviRel()
        rel.Join.SecurityMode = 3
        Dim seq = rel.GetPicJoinString(False)
        Assert.Contains(Hex("at+rsi_wepkey="), seq)
        Assert.DoesNotContain(Hex("at+rsi_psk="), seq)
        Assert.EndsWith(Hex(vbCr & vbLf & "ÿóO" & ChrW(160) & "ÿóK" & ChrW(8)), seq)
        Dim wait = Hex(vbCr & vbLf & "ÿñO" & ChrW(160)) & String.Concat(Enumerable.Repeat(Hex("ÿð" & ChrW(8)), 40)) & Hex("ÿû")
        Assert.Contains(wait, seq)
    End Sub

    <Fact>
    Public Sub AntennaCommandSendsTheGainsSetOnIt()
        Dim rel As New NorviRel()
        rel.Antenna.TwoGhzGain = 5
        rel.Antenna.FiveGhzGain = 2
        Assert.Equal("at+rsi_antenna=0,5,2", rel.GetRPcmd(CmdType.Antenna))
    End Sub

End Class
