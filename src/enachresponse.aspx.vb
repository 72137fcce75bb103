Imports System.Net.Mail
Imports System.IO
Public Class enachresponse
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Request looks the key up across the query string, form, cookies and server variables, so
        ' msg may arrive by GET or POST.
        Dim ky As String = Convert.ToString(Request("msg"))
        ' HTML-encoding the echoed value stops any markup in msg from being rendered as page
        ' content.
        Response.Write(Server.HtmlEncode(ky))
        ' The same message fills both the user-info and the error-desc lines, and today's date
        ' string is converted back to a Date at midnight for the DateTime parameter.
        WriteLog_WithRef_webhook("11", ky, ky, Now.Date.ToString, "", "")
    End Sub
    Public Sub WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ErrIn As String, ByVal callid As String)
        Dim sw As StreamWriter = Nothing
        If (Not System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory + "\LogFileBilldesk")) Then
            System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "\LogFileBilldesk")
        End If
        ' Each call writes a new file named by a timestamp plus a GUID, so concurrent requests in
        ' the same second do not share a file.
        sw = File.AppendText(AppDomain.CurrentDomain.BaseDirectory + "\\LogFileBilldesk\\" + "ErrorFile" + System.DateTime.Now.ToString("ddMMMyyyyhhmmss") + "_" + System.Guid.NewGuid().ToString("N") + ".log")
        Dim str As New Text.StringBuilder("")
        str.Append("Error Date      :" + vbTab + Now & vbNewLine)
        str.Append("Module          :DATALAYER" & vbNewLine)
        str.Append("User Reqrefno   :" + Reqrefno & vbNewLine)
        str.Append("User Info       :" + ErrDesc & vbNewLine)
        str.Append("Error Desc      :" + ErrSrc & vbNewLine)
        str.Append("Other Info      :" + DateTime & vbNewLine)
        str.Append("Error In        :" + ErrIn & vbNewLine)
        str.Append("Parameter Info  :" + callid & vbNewLine)
        str.Append("*********************************************************************")
        sw.WriteLine(str.ToString)
        sw.Close()
        If sw Is Nothing Then
            sw.Close()
            sw = Nothing
        End If
    End Sub
End Class
