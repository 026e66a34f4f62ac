Public Class ActivationSupportTests

    <Fact>
    Public Sub RequestSurvivesEncryptAndCompress()
        Dim request As New ActivationAPI.GetActivationKeyRequestMessage("KEY-1234", "SIG-99")
        Dim data = ActivationAPI.EncryptAndCompress(request)
        Dim back = DirectCast(ActivationAPI.DecryptAndDecompress(data), ActivationAPI.GetActivationKeyRequestMessage)
        Assert.Equal("KEY-1234", back.LicKey)
        Assert.Equal("SIG-99", back.SysSig)
    End Sub

End Class
