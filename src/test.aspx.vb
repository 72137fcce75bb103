Imports System.Web
Imports Newtonsoft.Json
Public Class test
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every load redirects at once to test2.aspx with three fixed values as lblRefno, lblScheme
    ''' and status, each URL-encoded, so "sample user" is sent as sample+user.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim caller As String = ""
        Dim TrnNo As String = "sample user"
        Dim scheme As String = "city"
        Dim Status As String = "state"
        Response.Redirect("test2.aspx?lblRefno=" + HttpUtility.UrlEncode(TrnNo) + "&lblScheme=" + HttpUtility.UrlEncode(scheme) + "&status=" + HttpUtility.UrlEncode(Status))
    End Sub
End Class
