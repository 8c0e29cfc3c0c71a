''' <summary>
''' Checks that QualeNo.Crypto's Encrypt and Decrypt return True and rewrite the passed string in
''' place. A fixed cipher text pins encryption, and a round trip pins decryption. Bad calls must
''' return False and leave result non-empty and unlike the plain text.
''' </summary>
Public Class CryptoTests

    ''' <summary>
    ''' Pass phrase, salt, hash algorithm and 16-character init vector, in the example's argument
    ''' order.
    ''' </summary>
    Private ReadOnly Data As String() = {"pass", "saltsalt", "SHA1", "1234567890123456"}

    <Fact>
    Public Sub EncryptGivesPbkdf2Aes256CbcCipherText()
        Dim result As String = "hi"
        Assert.True(New QualeNo.Crypto().Encrypt(result, Data))
        Assert.Equal("z/OOWahLPajYNBIBQ1envQ==", result)
    End Sub

    <Fact>
    Public Sub DecryptGivesBackTextOfSeveralBlocks()
        Dim text As String = "Grüße aus Köln, ½ € für das Café – ünïcödé über drei Blöcke"
        Dim result As String = text
        Dim crypto As New QualeNo.Crypto()
        Assert.True(crypto.Encrypt(result, Data))
        Assert.True(crypto.Decrypt(result, Data))
        Assert.Equal(text, result)
    End Sub

    <Fact>
    Public Sub FailuresReturnFalseWithMessage()
        Dim crypto As New QualeNo.Crypto()
        Dim result As String = "hi"
        ' Init vector is left out, so the call must fail.
        Assert.False(crypto.Encrypt(result, "pass", "saltsalt", "SHA1"))
        Assert.NotEqual("hi", result)
        Assert.NotEmpty(result)

        ' This is the first test's cipher text, so only the wrong pass phrase makes decryption
        ' fail.
        result = "z/OOWahLPajYNBIBQ1envQ=="
        Assert.False(crypto.Decrypt(result, "wrong", "saltsalt", "SHA1", "1234567890123456"))
        Assert.NotEqual("hi", result)
        Assert.NotEmpty(result)
    End Sub

End Class
