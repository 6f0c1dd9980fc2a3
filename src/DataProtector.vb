Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public Class DataProtector


    ''' <summary>
    ''' Derives the AES key from a passphrase with PBKDF2 (Rfc2898DeriveBytes) and a fixed salt, so
    ''' the same passphrase always yields the same key, which lets Decrypt reverse Encrypt.
    ''' </summary>
    Private Shared Function GetHashKey(ByVal hashKey As String) As Byte()
        Dim encoder As New UTF8Encoding()
        Dim salt As String = Nothing
        salt = IIf(Not String.IsNullOrEmpty(salt), salt, "<salt-placeholder>") ' Make this any string as long as it is at least 8 bytes long and constant.
        Dim saltValue = encoder.GetBytes(salt)
        Dim rfc2898 As New Rfc2898DeriveBytes(hashKey, saltValue)

        ' VB's / gives 16.0, which converts to the Integer 16, so the result is 16 bytes, an
        ' AES-128 key.
        Return rfc2898.GetBytes(128 / 8)
    End Function
    ''' <summary>
    ''' Uses the built-in passphrase; only Decrypt(String), which uses the same one, can read the
    ''' result.
    ''' </summary>
    Public Shared Function Encrypt(ByVal dataToEncrypt As String) As String
        Return Encrypt(GetHashKey("<passphrase>"), dataToEncrypt)
    End Function

    Public Shared Function Encrypt(ByVal hashKey As String, ByVal dataToEncrypt As String) As String
        Return Encrypt(GetHashKey(hashKey), dataToEncrypt)
    End Function

    Private Shared Function Encrypt(ByVal key() As Byte, ByVal dataToEncrypt As String) As String
        Dim crypto As New AesManaged
        crypto.Key = key
        ' The IV must match the 16-byte AES block size, which the 16-byte derived key meets;
        ' Decrypt sets the same IV.
        crypto.IV = key
        ' Create a new MemoryStream object to contain the encrypted bytes.
        Dim memoryStream As New MemoryStream()
        ' Create a CryptoStream object to perform the encryption.
        Dim encryptor As ICryptoTransform = crypto.CreateEncryptor()
        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)

        ' Encode the data.
        Dim toEncrypt() As Byte = System.Text.Encoding.UTF8.GetBytes(dataToEncrypt)
        ' Write all data to the crypto stream and flush it.
        cryptoStream.Write(toEncrypt, 0, toEncrypt.Length)
        ' Writes the padded final block; without it the last partial block would be missing from
        ' the output.
        cryptoStream.FlushFinalBlock()
        ' Get the encrypted array of bytes.
        cryptoStream.Close()
        ' ToArray still works after the MemoryStream is closed by the CryptoStream.
        Return Convert.ToBase64String(memoryStream.ToArray())

    End Function


    ''' <summary>
    ''' Any failure, such as invalid Base64 or bad padding from a wrong key, returns Nothing; the
    ''' other overloads let exceptions propagate.
    ''' </summary>
    Public Shared Function Decrypt(ByVal encryptedString As String) As String
        Try
            Return Decrypt(GetHashKey("<passphrase>"), encryptedString)
        Catch ex As Exception

            Return Nothing

        End Try
    End Function

    Public Shared Function Decrypt(ByVal hashKey As String, ByVal encryptedString As String) As String
        Return Decrypt(GetHashKey(hashKey), encryptedString)
    End Function

    Private Shared Function Decrypt(ByVal key() As Byte, ByVal encryptedString As String) As String
        Dim crypto As New AesManaged
        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedString)
        crypto.Key = key
        crypto.IV = key
        Dim memoryStream As New MemoryStream()
        Dim decryptor As ICryptoTransform = crypto.CreateDecryptor()

        Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Write)
        cryptoStream.Write(encryptedBytes, 0, encryptedBytes.Length)
        cryptoStream.Flush()
        ' Close completes the final block and strips the padding, so the plaintext is only whole
        ' after this.
        cryptoStream.Close()

        Dim decryptedBytes() As Byte = memoryStream.ToArray()
        Return System.Text.Encoding.UTF8.GetString(decryptedBytes, 0,
           decryptedBytes.Length)
    End Function

End Class
