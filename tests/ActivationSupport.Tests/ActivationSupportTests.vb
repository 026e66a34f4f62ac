Public Class ActivationSupportTests

    <Fact>
    Public Sub RequestSurvivesEncryptAndCompress()
        Dim request As New ActivationAPI.GetActivationKeyRequestMessage("KEY-1234", "SIG-99")
        Dim data = ActivationAPI.EncryptAndCompress(request)
        Dim back = DirectCast(ActivationAPI.DecryptAndDecompress(data), ActivationAPI.GetActivationKeyRequestMessage)
        Assert.Equal("KEY-1234", back.LicKey)
        Assert.Equal("SIG-99", back.SysSig)
    End Sub

    <Fact>
    Public Sub TheActivationServerRefuses()
        Dim listener = ActivationServer.ActivationServer.Serve(18452)
        Try
            ActivationAPI.URLActivation = "http://127.0.0.1:18452"
            Dim ex = Assert.Throws(Of Net.WebException)(Function() ActivationAPI.Ping("hello"))
            Assert.Equal(Net.HttpStatusCode.Forbidden, DirectCast(ex.Response, Net.HttpWebResponse).StatusCode)
        Finally
            listener.Stop()
        End Try
    End Sub

End Class
