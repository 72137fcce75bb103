Imports System.Configuration
Imports System.Net.Mail
Imports System.Net

Partial Public Class TestMail
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Sends the test mail to the address in txtEmail. Unlike MailTest, a failure is written out
    ''' and then rethrown instead of being logged.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Try

            Dim walletstatus As String
            Dim emailstatus As String
            Dim newds As DataSet
            ' Assigned just before the test, so the send branch always runs.
            walletstatus = "Y"
            emailstatus = Nothing
            newds = New DataSet
            If walletstatus = "Y" Then

                Using MailMessage As New MailMessage()
                    ' This block closes right after Send. The enclosing message block keeps the
                    ' message alive for the status check that follows.
                    Using SmtpClients As New SmtpClient()
                    ' Uses the same AppSettings keys as MailTest. A missing key throws
                    ' NullReferenceException on ToString.
                    SmtpClients.Host = ConfigurationManager.AppSettings("TestMailServer").ToString()
                    SmtpClients.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("TestMailsmtpUserName").ToString(), ConfigurationManager.AppSettings("TestMailsmtpPassword").ToString())
                    SmtpClients.Port = Convert.ToInt32(ConfigurationManager.AppSettings("TestMailsmtpserverport").ToString())
                    SmtpClients.EnableSsl = True
                    MailMessage.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                    MailMessage.Subject = "Test Mail"
                    ' Empty text throws ArgumentException, a malformed address throws
                    ' FormatException, and commas yield several recipients.
                    MailMessage.To.Add(txtEmail.Text)
                    Dim sb As New System.Text.StringBuilder

                    sb.Append("This is a test mail")
                    sb.Append("Regards,<br/>")
                    sb.Append("LanroDexKart Support<br/>")
                    MailMessage.IsBodyHtml = True
                    MailMessage.Body = sb.ToString

                    MailMessage.Headers.Add("X-APIHEADER", "TEST MAIL")

                    SmtpClients.Send(MailMessage)
                    End Using
                    ' The option keeps its default of None, so CStr gives "0" and the success
                    ' table is always built after a completed send.
                    emailstatus = CStr(MailMessage.DeliveryNotificationOptions)
                    Response.Write("emailstatus" + emailstatus)
                    If emailstatus = "0" Then
                        Response.Write("emailstatus" + emailstatus)
                        Dim dt As New DataTable
                        dt.Columns.Add("Error_Code")
                        dt.Columns.Add("Error_Message")
                        dt.Columns.Add("EncryptionFlag")
                        Dim row As DataRow = dt.NewRow()

                        row("Error_Code") = "0"
                        row("Error_Message") = "Success"
                        row("EncryptionFlag") = "Y"

                        dt.Rows.Add(row)
                        newds.Tables.Add(dt)
                        ' newds has exactly one table here, so only the Else branch applies.
                        If newds.Tables.Count > 1 Then
                            newds.Tables(0).TableName = "Dtinformation"
                            newds.Tables(1).TableName = "DtData"
                        Else
                            newds.Tables(0).TableName = "Dtinformation"
                        End If
                    End If

                End Using


            End If
        Catch ex As Exception
            ' Written before the rethrow, so it reaches the response only if the page's error
            ' handling keeps that output.
            Response.Write("Error occured ")
            ' Throw ex passes the failure on to ASP.NET error handling. The reported stack trace
            ' starts at this line.
            Throw ex
        End Try
    End Sub
End Class
