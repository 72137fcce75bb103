Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text

Public Class SecurityTripledes

    ''' <summary>
    ''' Encrypt string value using TripleDES cryptography algorithm
    ''' </summary>
    ''' <param name="encryptpass">String to be encrypted</param>
    ''' <param name="usehashing">Use MD5 hash or not</param>
    ''' <returns>Encrypted string value</returns>
    Public Function Encrypt(ByVal encryptpass As String, ByVal usehashing As Boolean, ByVal key As String) As String
        Dim keyarr() As Byte
        Dim resarr() As Byte
        'string to encrypt convert to byte
        Dim toenarr() As Byte = UTF8Encoding.UTF8.GetBytes(encryptpass)
        'If hashing use get hashcode regards to your key
        If (usehashing) Then
            Dim hashmd5 As New MD5CryptoServiceProvider
            'Get hashcode
            keyarr = hashmd5.ComputeHash(UTF8Encoding.UTF8.GetBytes(key))
            'clear all resource 
            hashmd5.Clear()
        Else
            'if not using md5 so key should be 24 byte
            keyarr = UTF8Encoding.UTF8.GetBytes(key)
        End If
        'now define the encryption algorithm we will use
        'There is others like DESCryptoService Provider
        'But we use this
        Dim tdes As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
        'set the secret key for the tripleDES algo
        tdes.Key = keyarr
        'set the mode of operation. there are other 4 modes
        tdes.Mode = CipherMode.ECB
        tdes.Padding = PaddingMode.PKCS7
        'create Encryptor from the object
        Dim encryptor As ICryptoTransform = tdes.CreateEncryptor
        'Do actual encryption
        resarr = encryptor.TransformFinalBlock(toenarr, 0, toenarr.Length)
        'relase all resource
        tdes.Clear()
        'return the encrypted string

        Return Convert.ToBase64String(resarr, 0, resarr.Length)
    End Function


    ''' <summary>
    ''' Decrypt string value using TripleDES cryptography algorithm
    ''' </summary>
    ''' <param name="cipherString">String to be decrypted</param>
    ''' <param name="usehashing">Use MD5 hash or not</param>
    ''' <returns>Decrypted string value</returns>
    Public Function Decrypt(ByVal cipherString As String, ByVal usehashing As Boolean, ByVal key As String) As String
        Dim keyarr() As Byte
        Dim resarr() As Byte
        'get the String encrypt
        Dim todearr() As Byte = Convert.FromBase64String(cipherString)
        If (usehashing) Then
            'if hashing was used get the hash code with regards to your key
            Dim hashmd5 As New MD5CryptoServiceProvider
            keyarr = hashmd5.ComputeHash(UTF8Encoding.UTF8.GetBytes(key))
            'release any resource held by the MD5CryptoServiceProvider
            hashmd5.Clear()
        Else
            'if hashing was not implimented get the byte code of the key
            keyarr = UTF8Encoding.UTF8.GetBytes(key)
        End If
        Dim tdes As TripleDESCryptoServiceProvider = New TripleDESCryptoServiceProvider
        'set the secret key for the tripleDES algorithm
        tdes.Key = keyarr
        'mode of operation. there are other 4 modes.
        'We choose ECB(Electronic code Book)
        tdes.Mode = CipherMode.ECB
        'padding mode(if any extra byte added)
        tdes.Padding = PaddingMode.PKCS7
        Dim decryptor As ICryptoTransform = tdes.CreateDecryptor
        resarr = decryptor.TransformFinalBlock(todearr, 0, todearr.Length)
        'Release resource held by TripleDes Encryptor
        tdes.Clear()

        Return UTF8Encoding.UTF8.GetString(resarr)
    End Function

End Class
