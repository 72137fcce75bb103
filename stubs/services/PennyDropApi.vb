' Stands in for the penny-drop token API (UrlUAT / UrlLive): POST Token/GenerateToken and
' POST Drop/PennyDrop, fields and credentials AES-encrypted with the session password that both sides
' derive from the SessionId header. The token call answers a JSON string holding {RefNumber, Status};
' the drop call answers the holder's name (App_Data/accounts.txt) and whether it matches InvestorName.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Web

Public Class PennyDropApi
    Implements IHttpHandler

    ' The penny-drop accounts of the applications: user id and password.
    Private Shared ReadOnly Users As New Dictionary(Of String, String) From {{"pdtaltevia", "Pd#2026"}}

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    ' SessionId = Base64("#@!@#$#" + 6-digit key + fund (3) + fund name); the password is
    ' fund name + "#@!@!#" + key + "_" + fund.
    Private Shared Function SessionPassword(ByVal sessionId As String) As String
        Dim k As String = Text.Encoding.UTF8.GetString(Convert.FromBase64String(sessionId)).Substring(7)
        Return k.Substring(9) & "#@!@!#" & k.Substring(0, 6) & "_" & k.Substring(6, 3)
    End Function

    Private Shared Function Decrypt(ByVal value As String, ByVal password As String) As String
        Dim derived As New Rfc2898DeriveBytes(SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(password)), New Byte(7) {}, 1000)
        Using aes As New RijndaelManaged With {.KeySize = 256, .BlockSize = 128, .Mode = CipherMode.CBC}
            aes.Key = derived.GetBytes(32)
            aes.IV = derived.GetBytes(16)
            Dim data As Byte() = Convert.FromBase64String(value)
            Return Text.Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim req As HttpRequest = context.Request
        Dim body As String = New StreamReader(req.InputStream).ReadToEnd()
        context.Response.ContentType = "application/json"
        Dim pwd, user, acno, ifsc As String
        Try
            pwd = SessionPassword(req.Headers("SessionId"))
            user = Decrypt(req.Headers("UserName"), pwd)
            ifsc = Decrypt(JsonValue(body, "IFSC"), pwd)
            acno = Decrypt(JsonValue(body, "AccountNo"), pwd)
            If Not Users.ContainsKey(user) OrElse Users(user) <> Decrypt(req.Headers("Password"), pwd) Then Throw New UnauthorizedAccessException()
        Catch ex As Exception
            context.Response.Write("""{\""RefNumber\"":\""\"",\""Status\"":\""F\""}""")
            Return
        End Try
        If req.PathInfo.EndsWith("Token/GenerateToken") Then
            Dim ref As String = "PD" & Right(acno, 4) & DateTime.Now.ToString("yyMMddHHmmss")
            context.Response.Write("""{\""RefNumber\"":\""" & ref & "\"",\""Status\"":\""S\""}""")
        ElseIf req.PathInfo.EndsWith("Drop/PennyDrop") Then
            Dim ref As String = Decrypt(JsonValue(body, "RequestKey"), pwd)
            Dim holder As String = BankAccounts.Holder(ifsc, acno)
            If holder Is Nothing Then
                context.Response.Write("{""Status"":""F"",""RefNumber"":""" & ref & """,""Message"":""Account not found at the bank""}")
            Else
                Dim match As String = If(NameMatch.Score(holder, Decrypt(JsonValue(body, "InvestorName"), pwd)) >= 90, "Y", "N")
                context.Response.Write("{""Status"":""S"",""RefNumber"":""" & ref & """,""BeneName"":""" & holder & """,""NameMatch"":""" & match & """}")
            End If
        Else
            context.Response.StatusCode = 404
        End If
    End Sub
End Class

