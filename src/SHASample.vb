Imports System.Security.Cryptography

''' <summary>
''' Checksum of the payment and e-mandate gateway requests: HMAC-SHA256 of the pipe-joined
''' message keyed with the merchant's checksum key, as uppercase hex.
''' </summary>
Public Class SHASample

    Public Function GenerateCheckSum(ByVal data As String, ByVal key As String) As String
        Using hmac As New HMACSHA256(Encoding.UTF8.GetBytes(key))
            Dim hash As Byte() = hmac.ComputeHash(Encoding.UTF8.GetBytes(data))
            Return BitConverter.ToString(hash).Replace("-", "").ToUpper()
        End Using
    End Function

End Class
