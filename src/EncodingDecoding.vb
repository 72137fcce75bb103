Imports System.Text.RegularExpressions
Imports Microsoft.JScript.GlobalObject

Public Class EncodingDecoding

    ''' <summary>
    ''' A symbol's position here is its 6-bit value, and '=' sits at index 64; Decode looks symbols
    ''' up in this string directly.
    ''' </summary>
    Dim keyStr As [String] = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/="
    ''' <summary>
    ''' Shared by every instance and refilled from keyStr on each Encode call.
    ''' </summary>
    Private Shared keyString() As Char
    Public Sub New()

    End Sub

    Public Function Encode(ByVal input As String)
        Dim output As String = ""
        Dim chr1, chr2, chr3 As Integer
        Dim enc1, enc2, enc3, enc4 As Integer
        Dim i As Integer = 0
        Try
            keyString = keyStr.ToCharArray()
            ' After escaping, every code fed to the bit packing below is ASCII, since other
            ' characters become %XX or %uXXXX.
            input = escape(input)

            chr1 = 0

            chr2 = 0
            chr3 = 0
            enc1 = 0
            enc2 = 0
            enc3 = 0
            enc4 = 0

            Do While i < input.Length

                Dim arrs As Char() = input.ToCharArray()
                If i < input.Length Then
                    chr1 = Convert.ToInt64(arrs(i))
                    i += 1
                End If
                If i < input.Length Then
                    chr2 = Convert.ToInt64(arrs(i))
                    i += 1
                End If
                If i < input.Length Then
                    chr3 = Convert.ToInt64(arrs(i))
                    i += 1
                End If
                ' Splits the 24 bits of three codes into four indices: 'Man' (77, 97, 110) gives
                ' 19, 22, 5, 46, which is 'TWFu'.
                enc1 = chr1 >> 2
                enc2 = ((chr1 And 3) << 4) Or (chr2 >> 4)
                enc3 = ((chr2 And 15) << 2) Or (chr3 >> 6)
                enc4 = chr3 And 63

                If Double.IsNaN(Convert.ToDouble(chr2)) Then
                    enc3 = CInt(enc4 = 64)
                ElseIf Double.IsNaN(Convert.ToDouble(chr3)) Then
                    enc4 = 64
                End If
                output = output & keyString(enc1) & keyString(enc2) & keyString(enc3) & keyString(enc4)
                ' Resetting makes a short final group read as zeros, so a lone 'M' gives 19, 16,
                ' 0, 0, which is 'TQAA'.
                chr1 = 0
                chr2 = 0
                chr3 = 0
                enc1 = 0
                enc2 = 0
                enc3 = 0
                enc4 = 0
            Loop
        Catch ex As Exception
            Throw ex
        End Try
        Return escape(output)
    End Function

    Public Function Decode(ByVal input As String)
        Dim output As String = ""
        Dim chr1, chr2, chr3 As Integer
        Dim enc1, enc2, enc3, enc4 As Integer
        Dim i As Integer = 0
        Try
            chr1 = 0


            chr2 = 0
            chr3 = 0
            enc1 = 0

            enc2 = 0
            enc3 = 0
            enc4 = 0
            ' arrs is taken before the replacement below, while the loop limit comes from the
            ' replaced input.
            Dim arrs As Char() = input.ToCharArray()
            Dim regexPattern As String = "/[^A-Za-z0-9\+\/\=]/g"
            Dim matchs As Match = Regex.Match(regexPattern, input)
            If matchs.Success Then
            End If
            Dim tt As String = input
            Dim value = "/[^A-Za-z0-9\+\/\=]/g"
            Dim replacement = ""
            Dim rgx = New Regex(value)
            input = rgx.Replace(input, replacement)

            Do While i < input.Length


                If (i < input.Length) Then
                    ' IndexOf yields the 6-bit value, 64 for '=', or -1 for a character outside
                    ' keyStr; a symbol past the end stays 0.
                    enc1 = keyStr.IndexOf(arrs(i))
                    i += 1
                End If
                If (i < input.Length) Then
                    enc2 = keyStr.IndexOf(arrs(i))
                    i += 1
                End If

                If (i < input.Length) Then
                    enc3 = keyStr.IndexOf(arrs(i))
                    i += 1
                End If

                If (i < input.Length) Then
                    enc4 = keyStr.IndexOf(arrs(i))
                    i += 1
                End If
                chr1 = (enc1 << 2) Or (enc2 >> 4)
                chr2 = ((enc2 And 15) << 4) Or (enc3 >> 2)
                chr3 = ((enc3 And 3) << 6) Or enc4

                ' Zero codes are dropped, which removes Encode's zero fill: 'TQAA' rebuilds 77, 0,
                ' 0 and decodes to 'M'. A real NUL character is lost the same way.
                If (Not chr1 = 0) Then
                    output = output & Convert.ToChar(chr1)
                End If
                ' An '=' in the third or fourth position suppresses the code it would complete.
                If (Not enc3 = 64) Then

                    If (Not chr2 = 0) Then
                        output = output & Convert.ToChar(chr2)
                    End If

                End If
                If (Not enc4 = 64) Then

                    If (Not chr3 = 0) Then
                        output = output & Convert.ToChar(chr3)
                    End If
                End If
                chr1 = 0
                chr2 = 0
                chr3 = 0
                enc1 = 0
                enc2 = 0
                enc3 = 0
                enc4 = 0
            Loop
        Catch ex As Exception

        End Try
        ' Exceptions are swallowed, so whatever was decoded before a failure is still unescaped
        ' and returned.
        Return unescape(output)
    End Function


    ''' <summary>
    ''' Adds 127 to each character whose Asc code is below 127, via Chr, so 'A' (65) becomes
    ''' Chr(192); other characters are copied as they are.
    ''' </summary>
    Public Function EncryptString_Ktrackgo(ByVal strTxt As String) As String
        Dim i As Integer
        Dim EncrytedStr, sChar As String

        EncrytedStr = ""
        For i = 1 To Len(strTxt)
            If Asc(Mid(strTxt, i, 1)) < 127 Then
                sChar = Chr(Asc(Mid(strTxt, i, 1)) + 127)
                EncrytedStr = EncrytedStr & sChar
            Else
                EncrytedStr = EncrytedStr & Mid(strTxt, i, 1)
            End If
        Next

        Return EncrytedStr

    End Function


    ''' <summary>
    ''' Subtracts 127 from each character whose Asc code is above 127, returning Chr(192) to 'A';
    ''' codes up to 127 are copied unchanged.
    ''' </summary>
    Public Function DecryptString_Ktrackgo(ByVal strTxt As String) As String
        Dim i As Integer
        Dim EncrytedStr, sChar As String

        EncrytedStr = ""
        For i = 1 To Len(strTxt)
            If Asc(Mid(strTxt, i, 1)) > 127 Then
                sChar = Chr(Asc(Mid(strTxt, i, 1)) - 127)
                EncrytedStr = EncrytedStr & sChar
            Else
                EncrytedStr = EncrytedStr & Mid(strTxt, i, 1)

            End If
        Next

        Return EncrytedStr
    End Function


    ''' <summary>
    ''' The key the connection settings are TamperProof-encoded with.
    ''' </summary>
    Public ReadOnly KEY128 As String = "KBCONSTR"

    ''' <summary>
    ''' Forwards value and key unchanged to CoreFunction.TamperProofStringDecode and returns its
    ''' result.
    ''' </summary>
    Public Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String
        Return CoreFunction.TamperProofStringDecode(value, key)
    End Function

End Class
