Public Class ProxCodeTests
    Private ReadOnly upd As clsUpdate

    Public Sub New()
        LvuDb.Setup()
        upd = New clsUpdate()
    End Sub

    <Fact>
    Public Sub TwentySixBitCardCarriesFacilityCardAndParity()
        ' 26-bit frame: even parity over the next 12 bits, facility 100, card 12345, odd parity.
        Dim code = upd.GenerateProxcode("100", "12345", ProxCardFormat.F26, ProxReaderType.StdProx)
        Assert.EndsWith("1" & "01100100" & "0011000000111001" & "1", code.Base64toBinaryString())
    End Sub

    <Fact>
    Public Sub FacilityCodeUserCodeListsFieldPlaces()
        Assert.Equal("00000064" & "1b" & "11" & "08" & "FC", upd.GenerateFcProxcode("100", ProxCardFormat.F26, ProxReaderType.StdProx))
    End Sub

    <Fact>
    Public Sub FortyEightBitOnAStandardReaderIsDecimal()
        Assert.Equal("910", upd.BinaryToProxCode("1010", ProxCardFormat.F48, ProxReaderType.StdProx))
    End Sub
End Class
