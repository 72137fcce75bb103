' Stands in for the name-match scoring API (POST /scores, JSON Name1, Name2, low_th, upp_th): the
' score is the share of name words the two have in common (0-100); at or above upp_th the decision
' is "Approved", at or above low_th "Review", else "Rejected".
Imports System.IO
Imports System.Web

Public Class NameMatch
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Shared Function Score(ByVal name1 As String, ByVal name2 As String) As Integer
        Dim a = UCase(name1).Split(" .,".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).Distinct().ToList()
        Dim b = UCase(name2).Split(" .,".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).Distinct().ToList()
        If a.Count + b.Count = 0 Then Return 0
        Return CInt(200 * a.Intersect(b).Count() / (a.Count + b.Count))
    End Function

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim body As String = New StreamReader(context.Request.InputStream).ReadToEnd()
        Dim s As Integer = Score(JsonValue(body, "Name1"), JsonValue(body, "Name2"))
        Dim decision As String = If(s >= Val(JsonValue(body, "upp_th")), "Approved", If(s >= Val(JsonValue(body, "low_th")), "Review", "Rejected"))
        context.Response.ContentType = "application/json"
        context.Response.Write("{""score"":" & s & ",""decision"":""" & decision & """}")
    End Sub
End Class

