Public Class CryptTests
    Private ReadOnly crypt As New clsCrypt()

    <Fact>
    Public Sub CredentialKeepsItsTypeAndComesBack()
        Dim z = crypt.EncryptCredType("123456", "EA")
        Assert.StartsWith("z", z)
        Assert.Equal("EA", crypt.GetCredType(z))
        Assert.Equal("123456", crypt.DecryptCred(z))
        Assert.Equal("456", crypt.GetPinLast3(z))
    End Sub

    <Fact>
    Public Sub TextWithoutTheZMarkHasNoType()
        Assert.Equal("", crypt.GetCredType("123456EA"))
        Assert.Equal("", crypt.DecryptCred("123456EA"))
    End Sub

    <Fact>
    Public Sub PasswordComesBackAndIsNotStoredPlain()
        Dim enc = crypt.encrypt_password("s3cret=;")
        Assert.NotEqual("s3cret=;", enc)
        Assert.Equal("s3cret=;", crypt.decrypt_password(enc))
    End Sub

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
    Public Sub BarcodeCodesBackUpperCasedOrIsRefused()
        Assert.Equal("AB-12", crypt.decode_barcode(crypt.encode_barcode("ab-12")))
        Assert.True(crypt.ValidCred("ab-12", "EB"))
        Assert.False(crypt.ValidCred("a~b", "EB"))
        Assert.False(crypt.ValidCred("ABCDEFGHI", "EB"))
    End Sub

    <Fact>
    Public Sub CompressedCredentialUnpacksPaddedWithF()
        Dim packed = crypt.compressCred("1234567EA")
        Assert.Equal(5, packed.Length)
        Assert.Equal("1234567EAF", crypt.uncompressCred(packed))
    End Sub
End Class
