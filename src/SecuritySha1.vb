Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.IO

Public Class SecuritySha1

    ''' <summary>
    ''' The passphrase, salt, hash name and iteration count below feed PasswordDeriveBytes in both
    ''' overloads, so changing any of them leaves text encrypted earlier undecryptable with these
    ''' defaults.
    ''' </summary>
    Private Shared strPassPhrase As String = "YOUR_PASSPHRASE"
    Private Shared strSaltValue As String = "YOUR_SALT"
    Private Shared strHashAlgorithm As String = "SHA1"
    Private Shared intPasswordIterations As Integer = 2
    ''' <summary>
    ''' Sixteen ASCII characters give a 16-byte initialization vector, matching the default 128-bit
    ''' block size of RijndaelManaged.
    ''' </summary>
    Private Shared strInitVector As String = "@1B2c3D4e5F6g7H8"
    ''' <summary>
    ''' Key size in bits; both overloads request keySize / 8 derived bytes, so 256 gives a 32-byte
    ''' key.
    ''' </summary>
    Private Shared intKeySize As Integer = 256

    Public Shared Function Encrypt(ByVal plainPassword As String) As String
        'Encrypt Function
        If plainPassword = "" Or plainPassword Is Nothing Then
            ' VB string comparison treats Nothing as equal to an empty string, so both null and
            ' empty input return an empty string without touching the cipher.
            Return String.Empty
        End If
        Return Encrypt(plainPassword, strPassPhrase, strSaltValue, strHashAlgorithm, intPasswordIterations, strInitVector, intKeySize)
    End Function

    Public Shared Function Encrypt(ByVal plaintext As String, ByVal passPhrase As String, ByVal saltValue As String, _
    ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer)

        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte()
        saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

        Dim plaintextBytes As Byte()
        plaintextBytes = Encoding.UTF8.GetBytes(plaintext)


        ' Decrypt must receive the same passphrase, salt bytes, hash name and iteration count,
        ' because the key is derived again there rather than stored.
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

        Dim keyBytes As Byte()
        keyBytes = password.GetBytes(keySize / 8)

        Dim symmetricKey As New RijndaelManaged
        symmetricKey.Mode = CipherMode.CBC

        Dim encryptor As ICryptoTransform
        encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

        Dim memoryStream As New MemoryStream

        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)

        cryptoStream.Write(plaintextBytes, 0, plaintextBytes.Length)

        ' FlushFinalBlock pads and writes the last block; without it the trailing partial block
        ' would never reach memoryStream.
        cryptoStream.FlushFinalBlock()

        Dim cipherTextBytes As Byte()
        cipherTextBytes = memoryStream.ToArray()

        memoryStream.Close()

        Dim cipherText As String
        ' Base64 turns the binary ciphertext into text that Decrypt reads back with
        ' Convert.FromBase64String.
        cipherText = Convert.ToBase64String(cipherTextBytes)
        Return cipherText
    End Function


    Public Shared Function Decrypt(ByVal encryptedPassword As String) As String
        'Decrypt Function
        If encryptedPassword = "" Or encryptedPassword Is Nothing Then
            Return String.Empty
        End If
        Return Decrypt(encryptedPassword, strPassPhrase, strSaltValue, strHashAlgorithm, intPasswordIterations, strInitVector, intKeySize)
    End Function


    Public Shared Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, _
    ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, _
    ByVal initVector As String, ByVal keySize As Integer) As String


        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte()
        saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

        Dim cipherTextBytes As Byte()
        cipherTextBytes = Convert.FromBase64String(cipherText)

        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

        Dim keyBytes As Byte()
        keyBytes = password.GetBytes(keySize / 8)

        Dim symmetricKey As New RijndaelManaged
        symmetricKey.Mode = CipherMode.CBC
        Dim decryptor As ICryptoTransform
        decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

        Dim memoryStream As New MemoryStream(cipherTextBytes)

        Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

        Dim plaintextBytes As Byte()
        ReDim plaintextBytes(cipherTextBytes.Length)

        Dim decryptedByteCount As Integer
        ' The decryptor strips the padding, so fewer bytes come out than went in. A 5-byte UTF-8
        ' input was padded to one 16-byte block, and the buffer here has 17 bytes.
        ' decryptedByteCount limits the decoding below to the bytes actually read.
        decryptedByteCount = cryptoStream.Read(plaintextBytes, 0, plaintextBytes.Length)

        memoryStream.Close()
        cryptoStream.Close()

        Dim plaintext As String
        plaintext = Encoding.UTF8.GetString(plaintextBytes, 0, decryptedByteCount)
        Return plaintext
    End Function


End Class
