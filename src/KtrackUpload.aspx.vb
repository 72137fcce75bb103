Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web.HttpContext
Imports ObjBAL
Public Class Ktrackupload
    Inherits System.Web.UI.Page
    ' Upload types the server would run or serve as configuration; UploadToTempFolder refuses them too.
    Friend Shared ReadOnly blockedExts As String() = New String() {".aspx", ".asp", ".ascx", ".ashx", ".asmx", ".asax", ".axd", ".svc", ".master", ".cshtml", ".vbhtml", ".config", ".asa", ".cer", ".cdx", ".shtml", ".shtm", ".stm", ".soap", ".rem", ".xamlx", ".exe", ".dll", ".bat", ".cmd", ".com", ".ps1", ".vbs", ".php", ".jsp", ".pl", ".cgi", ".py"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
   
    ''' <summary>
    ''' Saves the posted file under the application's KtrackUploadDoc folder; the label gets refusal
    ''' or error text, or is cleared when no file was posted.
    ''' </summary>
    Protected Sub btnsave_Click(sender As Object, e As EventArgs) Handles btnsave.Click
        Dim sb As New StringBuilder()
        If (FileUpload1.HasFile) Then
            Try
                Dim svrfilePath As String = Current.Request.ApplicationPath
                Dim svrPath As String = Current.Request.MapPath(svrfilePath)

                ' Folders sent by the client are dropped, and trailing dots and spaces are trimmed
                ' because Windows discards them: "a.aspx. " becomes "a.aspx" and is checked as
                ' ".aspx".
                Dim upFileName As String = Path.GetFileName(FileUpload1.FileName).TrimEnd("."c, " "c)
                ' Lowercased to match the lowercase entries in blockedExts.
                Dim upExt As String = Path.GetExtension(upFileName).ToLowerInvariant()
                ' Colons are refused because Windows treats them as drive or stream separators,
                ' not as name characters.
                If upFileName.Length = 0 OrElse upFileName.Contains(":") OrElse Array.IndexOf(blockedExts, upExt) >= 0 Then
                    sb.Append("Unable to save file <br/> File type not allowed")
                Else
                    FileUpload1.SaveAs(svrPath & "\KtrackUploadDoc\" & upFileName)
                End If
            Catch ex As Exception
                ' Failures in mapping or saving, such as a missing folder, are shown in the label
                ' instead.
                sb.AppendFormat("Unable to save file <br/> {0}", ex.Message)
            End Try

        End If

        lblmessage.Text = sb.ToString()

    End Sub

End Class
