Imports Fenvitec.BOS35.Encryption
Imports Xunit

Public Class EncryptionTests

    <Theory>
    <InlineData("AES")>
    <InlineData("DES")>
    <InlineData("TripleDES")>
    Public Sub DecryptGivesTextBackOrEmpty(aaKind As String)
        ' Each cipher class is looked up by name in the assembly that holds MD5 and built with a
        ' one-string key. Encrypt and Decrypt are late-bound, so every class needs members with
        ' those names.
        Dim aaType As Type = GetType(MD5).Assembly.GetType("Fenvitec.BOS35.Encryption." & aaKind)
        Dim aaRight As Object = Activator.CreateInstance(aaType, "密钥-1")
        Dim aaWrong As Object = Activator.CreateInstance(aaType, "密钥-2")
        Dim aaText As String = "加密测试 Encryption 123"

        Dim aaCipher As String = aaRight.Encrypt(aaText)
        Assert.NotEqual(aaText, aaCipher)
        Assert.Equal(aaText, aaRight.Decrypt(aaCipher))
        ' A wrong key, or input that is not Base64, yields "" instead of an exception.
        Assert.Equal("", aaWrong.Decrypt(aaCipher))
        Assert.Equal("", aaRight.Decrypt("不是Base64!"))
    End Sub

    <Fact>
    Public Sub MD5OfAbc()
        ' The digest comes back as 32 uppercase hex characters.
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", MD5.Encrypt("abc"))
    End Sub

End Class
