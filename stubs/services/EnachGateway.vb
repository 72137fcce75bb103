' Stands in for the e-mandate (e-NACH) gateway: takes the signed request "msg" the registration pages
' post (merchant|reference|mandate details|...|return URL|checksum) and answers a page that posts the
' response "msg" back to the request's return URL: merchant and reference echoed, field 14 the status
' (0300 registered, 0399 failed), 15 the UMRN, 24 the reason, 25 the checksum of the rest (an
' HMAC-SHA256, hex, keyed with the merchant's key in App_Data/merchant-keys.txt). Every answer is
' failed unless "?next=success" was called just before; that call makes the next answer a success.
Imports System.Web

Public Class EnachGateway
    Implements IHttpHandler

    Private Shared nextSuccess As Boolean

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.QueryString("next") = "success" Then
            nextSuccess = True
            Return
        End If
        Dim request As String() = If(context.Request("msg"), "").Split("|"c)
        If request.Length < 3 Then
            context.Response.StatusCode = 400
            Return
        End If
        Dim success As Boolean = nextSuccess
        nextSuccess = False
        Dim answer As String() = Enumerable.Repeat("NA", 26).ToArray()
        answer(0) = request(0)
        answer(1) = request(1)
        answer(14) = If(success, "0300", "0399")
        If success Then answer(15) = "VNTA" & DateTime.Now.ToString("yyMMdd") & request(1).PadLeft(8, "0"c)
        answer(24) = If(success, "Mandate registered", "Mandate registration declined by the bank")
        answer(25) = PaymentGateway.CheckSum(answer(0), String.Join("|", answer.Take(25)))
        context.Response.ContentType = "text/html"
        context.Response.Write("<html><body onload=""document.forms[0].submit()""><form method=""post"" action=""" &
                               HttpUtility.HtmlAttributeEncode(request(request.Length - 2)) & """><input type=""hidden"" name=""msg"" value=""" &
                               HttpUtility.HtmlAttributeEncode(String.Join("|", answer)) & """ /></form></body></html>")
    End Sub
End Class
