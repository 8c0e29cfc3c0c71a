''' <summary>
''' Plays a COM client's part: makes QualeNo.Crypto by its ProgId and calls it late-bound.
''' Usage: Example text passPhrase saltValue hashAlgorithm initVector
''' </summary>
Module Example

    Sub Main(ByVal args As String())
        Dim crypto As Object = CreateObject("QualeNo.Crypto")
        Dim result As String = args(0)
        Console.WriteLine(crypto.Encrypt(result, args(1), args(2), args(3), args(4)) & " " & result)
        Console.WriteLine(crypto.Decrypt(result, args(1), args(2), args(3), args(4)) & " " & result)
    End Sub

End Module
