Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web.HttpContext
Imports ObjBAL
Public Class Ktrackupload
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
   
    Protected Sub btnsave_Click(sender As Object, e As EventArgs) Handles btnsave.Click
        Dim sb As New StringBuilder()
        If (FileUpload1.HasFile) Then
            Try
                Dim svrfilePath As String = Current.Request.ApplicationPath
                Dim svrPath As String = Current.Request.MapPath(svrfilePath)

                FileUpload1.SaveAs(svrPath & "\KtrackUploadDoc\" & FileUpload1.FileName)
            Catch ex As Exception
                sb.AppendFormat("Unable to save file <br/> {0}", ex.Message)
            End Try

        End If

        lblmessage.Text = sb.ToString()

    End Sub

End Class
