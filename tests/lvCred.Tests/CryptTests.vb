''' <summary>LockView's rules for the credentials an operator types (clsCrypt.ValidCred).</summary>
Public Class CryptTests
    Private ReadOnly crypt As New clsCrypt()

    <Fact>
    Public Sub PushbuttonCodesAreFourToFourteenDigits()
        Assert.True(crypt.ValidCred("1234", "EA"))
        Assert.False(crypt.ValidCred("123", "EA"))
        Assert.False(crypt.ValidCred("123456789012345", "EA"))
        Assert.False(crypt.ValidCred("12a4", "EA"))
        Assert.True(crypt.ValidCred("12", "AC"))
        Assert.True(crypt.ValidCred("anything", "FC"))
    End Sub

    <Fact>
    Public Sub BarcodeCodesOfOtherCharactersOrTooLongAreRefused()
        Assert.True(crypt.ValidCred("ab-12", "EB"))
        Assert.False(crypt.ValidCred("a~b", "EB"))
        Assert.False(crypt.ValidCred("ABCDEFGHI", "EB"))
    End Sub
End Class
