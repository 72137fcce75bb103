' Stands in for the KRA (CVL) PAN-status REST service: GET <base>/MAF_WEB/<passcode>/<PAN> answers
' "<PAN>-<code>~Status-<text>~<KRA>-<code>"; a PAN no KRA holds gets code 05, NOT REGISTERED.
Imports System.Web

Public Class CvlKra
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim parts As String() = context.Request.PathInfo.Trim("/"c).Split("/"c)
        Dim pan As String = UCase(parts(parts.Length - 1))
        Dim kra As String() = Nothing
        If parts.Length < 3 OrElse parts(0) <> "MAF_WEB" OrElse parts(1) = "" Then
            context.Response.StatusCode = 400
        ElseIf KraRegister.Registered.TryGetValue(pan, kra) Then
            context.Response.Write(pan & "-" & kra(1) & "~Status-" & kra(2) & "~" & kra(0) & "KRA-" & kra(1))
        Else
            context.Response.Write(pan & "-05~Status-NOT REGISTERED~NONE-05")
        End If
    End Sub
End Class

