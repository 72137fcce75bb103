' Stand-in for the translation API v2 (GET ?key&source&target&q, appSettings TranslateApiUrl): each
' word of q found in a small English word list is put into the target language (hi, ta, te), other
' words stay; answers {"data":{"translations":[{"translatedText":...}]}}, an unknown target 400.
Imports System.Web

Public Class Translate
    Implements IHttpHandler

    Private Shared ReadOnly Words As New Dictionary(Of String, String()) From {
        {"fund", {"फंड", "நிதி", "నిధి"}}, {"account", {"खाता", "கணக்கு", "ఖాతా"}},
        {"investor", {"निवेशक", "முதலீட்டாளர்", "పెట్టుబడిదారు"}}, {"statement", {"विवरण", "அறிக்கை", "ప్రకటన"}}}
    Private Shared ReadOnly Languages As String() = {"hi", "ta", "te"}

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim target = Array.IndexOf(Languages, LCase(context.Request.QueryString("target")))
        context.Response.ContentType = "application/json; charset=utf-8"
        If target < 0 Then
            context.Response.StatusCode = 400
            context.Response.Write("{""error"":{""code"":400,""message"":""Bad language pair: " & HttpUtility.JavaScriptStringEncode(context.Request.QueryString("target")) & """}}")
        Else
            Dim text = String.Join(" ", If(context.Request.QueryString("q"), "").Split(" "c).Select(Function(w) If(Words.ContainsKey(LCase(w)), Words(LCase(w))(target), w)))
            context.Response.Write("{""data"":{""translations"":[{""translatedText"":""" & HttpUtility.JavaScriptStringEncode(text) & """}]}}")
        End If
    End Sub
End Class
