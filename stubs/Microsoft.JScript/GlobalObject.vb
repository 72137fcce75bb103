' Stand-in for Microsoft.JScript.dll (the JScript .NET run-time library), which Mono does not ship.
' Only GlobalObject.escape and GlobalObject.unescape, the two members EncodingDecoding.vb and
' EncodingDecodingTest.vb call, following JavaScript's escape/unescape rules.
Imports System.Text

Namespace Microsoft.JScript

    Public Class GlobalObject

        ' Characters that escape leaves unchanged besides A-Z, a-z and 0-9.
        Private Const Unreserved As String = "@*_+-./"
        Private Const HexDigits As String = "0123456789ABCDEF"

        ''' <summary>
        ''' JavaScript escape: A-Z a-z 0-9 @ * _ + - . / stay as they are; every other UTF-16 code unit
        ''' below 256 becomes %XX, the rest %uXXXX (upper-case hex). Nothing is JavaScript's undefined,
        ''' which converts to the text "undefined".
        ''' </summary>
        Public Shared Function escape(ByVal [string] As String) As String
            If [string] Is Nothing Then [string] = "undefined"
            Dim sb As New StringBuilder([string].Length)
            For Each c As Char In [string]
                Dim code As Integer = AscW(c) And &HFFFF
                If (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) OrElse
                   (c >= "0"c AndAlso c <= "9"c) OrElse Unreserved.IndexOf(c) >= 0 Then
                    sb.Append(c)
                ElseIf code < 256 Then
                    sb.Append("%"c).Append(HexDigits(code >> 4)).Append(HexDigits(code And 15))
                Else
                    sb.Append("%u")
                    sb.Append(HexDigits((code >> 12) And 15)).Append(HexDigits((code >> 8) And 15))
                    sb.Append(HexDigits((code >> 4) And 15)).Append(HexDigits(code And 15))
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' JavaScript unescape: %uXXXX and %XX (hex digits of either case) become the code unit they
        ''' name; a % not followed by a complete sequence is kept as it is. Nothing is undefined, as in
        ''' escape.
        ''' </summary>
        Public Shared Function unescape(ByVal [string] As String) As String
            If [string] Is Nothing Then [string] = "undefined"
            Dim s As String = [string]
            Dim n As Integer = s.Length
            Dim sb As New StringBuilder(n)
            Dim k As Integer = 0
            While k < n
                Dim c As Char = s(k)
                If c = "%"c Then
                    If k + 6 <= n AndAlso s(k + 1) = "u"c Then
                        Dim v As Integer = HexValue(s, k + 2, 4)
                        If v >= 0 Then
                            sb.Append(ChrW(v))
                            k += 6
                            Continue While
                        End If
                    End If
                    If k + 3 <= n Then
                        Dim v As Integer = HexValue(s, k + 1, 2)
                        If v >= 0 Then
                            sb.Append(ChrW(v))
                            k += 3
                            Continue While
                        End If
                    End If
                End If
                sb.Append(c)
                k += 1
            End While
            Return sb.ToString()
        End Function

        ' Value of count hex digits of s from start, or -1 if any of them is not a hex digit.
        Private Shared Function HexValue(ByVal s As String, ByVal start As Integer, ByVal count As Integer) As Integer
            Dim v As Integer = 0
            For i As Integer = start To start + count - 1
                Dim d As Integer = HexDigits.IndexOf(Char.ToUpperInvariant(s(i)))
                If d < 0 Then Return -1
                v = v * 16 + d
            Next
            Return v
        End Function

    End Class

End Namespace
