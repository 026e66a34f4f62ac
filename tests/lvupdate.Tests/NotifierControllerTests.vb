''' <summary>The message providers that LockView's Notifier settings turn off by name on each save.</summary>
Public Class NotifierControllerTests
    Public Sub New()
        LvuDb.Setup()
        LvuDb.Exec("DELETE FROM ServiceProviders")
        LvuDb.Exec("INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('TeleMessage', 'SMS', '', '', '', '')")
    End Sub

    <Fact>
    Public Sub ProviderTurnedOffAgainStaysOffAndAnUnknownOneIsRefused()
        Controllers.NotifierController.ServiceProviderTurnOff("TeleMessage")
        Controllers.NotifierController.ServiceProviderTurnOff("TeleMessage")
        Assert.Equal("TeleMessage OFF", LvuDb.Scalar("SELECT ProviderName FROM ServiceProviders"))
        Assert.Throws(Of ArgumentNullException)(Sub() Controllers.NotifierController.ServiceProviderTurnOff("SMTP Server"))
    End Sub
End Class
