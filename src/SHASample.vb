Imports System.Security.Cryptography

''' <summary>
''' Checksum of the payment and e-mandate gateway requests and answers: HMAC-SHA256 of the
''' pipe-joined message keyed with the merchant's checksum key, as uppercase hex.
''' </summary>
Public Class SHASample

    Public Function GenerateCheckSum(ByVal data As String, ByVal key As String) As String
        Using hmac As New HMACSHA256(Encoding.UTF8.GetBytes(key))
            Dim hash As Byte() = hmac.ComputeHash(Encoding.UTF8.GetBytes(data))
            Return BitConverter.ToString(hash).Replace("-", "").ToUpper()
        End Using
    End Function

    ''' <summary>Whether a gateway answer (pipe-joined, its checksum the last field) bears the checksum
    ''' of the rest under this key.</summary>
    Public Function VerifyCheckSum(ByVal message As String, ByVal key As String) As Boolean
        Dim last As Integer = message.LastIndexOf("|"c)
        Return last > 0 AndAlso message.Substring(last + 1) = GenerateCheckSum(message.Substring(0, last), key)
    End Function

    ''' <summary>
    ''' Whether an e-mandate gateway answer (pipe-joined, its checksum the last field) bears the
    ''' checksum of the rest under the key of the merchant it names first: the trust or custom-fund
    ''' merchant's key, else the common mandates' key.
    ''' </summary>
    Public Function IsGenuineEnachResponse(ByVal message As String) As Boolean
        Dim settings As NameValueCollection = ConfigurationManager.AppSettings
        Dim merchant As String = message.Split("|"c)(0)
        Dim key As String = If(merchant = settings("TrustMerId_Live"), settings("TrustChecksum_Live"),
                               If(merchant = settings("customMerId_Live"), settings("customChecksum_Live"), settings("EnachCheckSum_117")))
        Return VerifyCheckSum(message, key)
    End Function

End Class
