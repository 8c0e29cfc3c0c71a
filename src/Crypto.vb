#Region " System Name Spaces "
Imports System.IO                       ' Supports memory streams
Imports System.Text                     ' Supports text encodings
Imports System.Security.Cryptography    ' Required for Rijndael encryption and key derivation
Imports System.Runtime.InteropServices  ' Supports COM visibility settings
#End Region

''' <summary>
''' Encryption
''' </summary>
<ComClass()> _
Public Class Crypto

    Public Function Encrypt(ByRef result As String, ByVal ParamArray data As String()) As Boolean
        Try
            result = CryptoRijndael.Encrypt(result, data(0), data(1), data(2), 2, data(3), 256)
        Catch ex As Exception
            result = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Function Decrypt(ByRef result As String, ByVal ParamArray data As String()) As Boolean
        Try
            result = CryptoRijndael.Decrypt(result, data(0), data(1), data(2), 2, data(3), 256)
        Catch ex As Exception
            result = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class

<ComVisible(False)> _
Friend Class CryptoRijndael

    ''' <summary>
    ''' This method encrypts the plainText string with the other parametes and returns cipherText.
    ''' </summary>
    ''' <param name="plainText">Plain text to be encrypted.</param>
    ''' <param name="passPhrase">Pass phrase which is needed to encrypt plain text.</param>
    ''' <param name="saltValue">The slat value.</param>
    ''' <param name="hashAlgorithm">The hash algorithm.</param>
    ''' <param name="passwordIterations">The password iterations.</param>
    ''' <param name="initVector">The init vector.</param>
    ''' <param name="keySize">The key size to use.</param>
    ''' <returns>The encrypted text as a base64-encoded string.</returns>
    Public Shared Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String

        ' Convert init vector to array of bytes.
        Dim initVectorBytes As Byte() = ASCIIEncoding.ASCII.GetBytes(initVector)

        ' Convert salt value to array of bytes.
        Dim saltValueBytes As Byte() = ASCIIEncoding.ASCII.GetBytes(saltValue)

        ' Convert plain text to array of bytes.
        Dim plainTextBytes As Byte() = UTF8Encoding.UTF8.GetBytes(plainText)

        ' Now create a PasswordDeriveBytes object
        ' using passphrase, salt, 
        ' hash algorithm name, and
        ' number of iterations. 
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

        ' Create a new password. Encapsulates password-based key derivation.
        Dim deriveBytes As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)

        ' Get derived bytes for key.
        Dim KeyBytes As Byte() = deriveBytes.GetBytes(keySize / 8)

        ' Create object which is used to write the encrypted data.
        Dim symmetricKey As New RijndaelManaged()

        ' Set Rijndael symmetric encryption algorithm mode.
        symmetricKey.Mode = CipherMode.CBC

        ' Create encryptor using password specified key bytes and init vector.
        Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(KeyBytes, initVectorBytes)

        ' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New MemoryStream()

        ' Define crypto stream which will be used to encrypt data.
        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)

        ' Start encrypting.
        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

        ' Finish encrypting. 
        cryptoStream.FlushFinalBlock()

        ' Convert our encrypted data from a memory stream into a byte array.
        Dim cipherTextBytes() As Byte = memoryStream.ToArray()

        ' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        ' Convert encrypted data into a base64-encoded string.
        Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)

        ' Return encrypted string.
        Encrypt = cipherText

    End Function

    ''' <summary>
    ''' Decrypt the cipherText string with the other parametes and returns plainText.
    ''' </summary>
    ''' <param name="cipherText">Text to be decrypted.</param>
    ''' <param name="passPhrase">Password phrase to decrypt.</param>
    ''' <param name="saltValue">The slat value.</param>
    ''' <param name="hashAlgorithm">The hash algorithm.</param>
    ''' <param name="passwordIterations">The password iterations.</param>
    ''' <param name="initVector">The init vector.</param>
    ''' <param name="keySize">The key size to use.</param>
    ''' <returns>The decrypted text.</returns>
    Public Shared Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String

        ' Convert init vector to array of bytes.
        Dim initVectorBytes As Byte() = ASCIIEncoding.ASCII.GetBytes(initVector)

        ' Convert salt value to array of bytes.
        Dim saltValueBytes As Byte() = ASCIIEncoding.ASCII.GetBytes(saltValue)

        ' Convert our cipher text into a byte array.
        Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

        ' Now create a PasswordDeriveBytes object
        ' using passphrase, salt, 
        ' hash algorithm name, and
        ' number of iterations. 
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

        ' Create a new password. Encapsulates password-based key derivation.
        Dim deriveBytes As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)

        ' Get derived bytes for key.
        Dim KeyBytes As Byte() = deriveBytes.GetBytes(keySize / 8)

        ' Create object which will be used to decrypt.
        Dim symmetricKey As New RijndaelManaged()

        ' Set Rijndael symmetric encryption algorithm mode.
        symmetricKey.Mode = CipherMode.CBC

        ' Create decryptor using password specified key bytes and init vector.
        Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(KeyBytes, initVectorBytes)

        ' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New MemoryStream(cipherTextBytes)

        ' Define crypto stream which will be used to decrypt data.
        Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

        ' Define array which will hold the value of decrypted data.
        Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length) {}

        ' Get the count of decrypted data.
        Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

        ' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        ' Convert decrypted data into a string. 
        ' Let us assume that the original plain text was UTF8-encoded.
        Dim plainText As String = UTF8Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)

        ' Return decrypted string.
        Decrypt = plainText

    End Function

End Class
