Imports System.Security.Cryptography
Imports System.Text

Public Class SecurityDes
    Shared EncryptionKey As String = "YOUR_KEY"    'Should be Equal to 8 Character Length
    Shared MD5 As New MD5CryptoServiceProvider

    ''' <summary>
    '''   Encrypts the specified plain text using DES algorithm.
    ''' </summary>
    ''' <param name="plainText">The plain text.</param>
    ''' <returns></returns>
    Public Function EncryptData(ByVal plainText As String) As String
        Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider
        des.Mode = CipherMode.ECB
        des.Padding = PaddingMode.PKCS7

        des.Key = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))
        des.IV = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))

        Dim plainBytes() As Byte
        plainBytes = Encoding.UTF8.GetBytes(plainText)
        Dim encypt As Byte() = des.CreateEncryptor().TransformFinalBlock(plainBytes, 0, plainBytes.Length)
        Return Convert.ToBase64String(encypt)
    End Function


    ''' <summary>
    '''   Decrypts the specified encrypted text using DES algorithm.
    ''' </summary>
    ''' <param name="encryptedText">The encrypted text.</param>
    ''' <returns></returns>
    Public Function DecryptData(ByVal encryptedText As String) As String
        Dim des As DES = New DESCryptoServiceProvider
        des.Mode = CipherMode.ECB
        des.Padding = PaddingMode.PKCS7

        des.Key = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))
        des.IV = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))

        Dim encryptedBytes() As Byte
        encryptedBytes = Convert.FromBase64String(encryptedText)
        Dim plain As Byte() = des.CreateDecryptor().TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length)
        Return System.Text.Encoding.UTF8.GetString(plain)
    End Function

End Class
