Imports System.Configuration
Imports System.Net.Mail
Imports System.Net

Partial Public Class MailTest
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level GetData instance that both catch blocks in this page use to write the error log
    ''' entry.
    ''' </summary>
    Dim obj As New GetData
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so this text comes before anything a click
        ' handler writes to the response.
        Response.Write("MailTest header")
    End Sub
	''' <summary>
	''' Builds and sends the same test mail as btnSubmit_Click. It closes the SMTP client before
	''' reading the status. Exceptions from the send path are caught and logged, not passed to the
	''' caller.
	''' </summary>
	Public Function SendMail()
		Dim ds As DataSet
        Dim walletstatus As String
        Dim emailstatus As String
        Dim randomNumber As New System.Random
        ' Next excludes its upper bound, so the value falls between 1000 and 99998.
        Dim myRandomNumber As Integer = randomNumber.[Next](1000, 99999)
        ' Set to "Y" just before the test below, so the send branch is always taken.
        walletstatus = "Y"
        emailstatus = Nothing
        ds = New DataSet
		Try
			If walletstatus = "Y" Then

				' The message block encloses the client block, so the message can still be read
				' after the client has been disposed.
				Using MailMessage As New MailMessage()
					Using SmtpClients As New SmtpClient()
					' A missing AppSettings key yields Nothing, and ToString on it throws
					' NullReferenceException, which the Catch below handles.
					SmtpClients.Host = ConfigurationManager.AppSettings("TestMailServer").ToString()
					SmtpClients.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("TestMailsmtpUserName").ToString(), ConfigurationManager.AppSettings("TestMailsmtpPassword").ToString())
					' A non-numeric port setting makes Convert.ToInt32 throw FormatException
					' before any connection is tried.
					SmtpClients.Port = Convert.ToInt32(ConfigurationManager.AppSettings("TestMailsmtpserverport").ToString())
					SmtpClients.EnableSsl = True
					MailMessage.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
					MailMessage.Subject = "Test Mail"
					' To.Add parses the text box value. Empty text throws ArgumentException, a
					' malformed address throws FormatException, and comma-separated addresses add
					' several recipients.
					MailMessage.To.Add(txtMail.Text)
                    Dim sb As New System.Text.StringBuilder

                    ' Append adds no separator, so only the <br/> tags break lines once IsBodyHtml
                    ' makes the body render as HTML.
                    sb.Append("This is a test mail")
                    sb.Append("Regards,<br/>")
                    sb.Append("LanroDexKart Support<br/>")
                    MailMessage.IsBodyHtml = True
                    MailMessage.Body = sb.ToString

                    MailMessage.Headers.Add("X-APIHEADER", "TEST MAIL")

                    ' Send blocks until the server accepts the message. SMTP failures surface as
                    ' SmtpException in the Catch.
                    SmtpClients.Send(MailMessage)
					End Using
					' DeliveryNotificationOptions is never set, so it keeps its default of None.
					' CStr of an enum gives its numeric value, so emailstatus becomes "0".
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
						ds.Tables.Add(dt)
						' ds starts empty and receives exactly one table, so Count is 1 and only
						' the Else branch runs, naming it "Dtinformation".
						If ds.Tables.Count > 1 Then
							ds.Tables(0).TableName = "Dtinformation"
							ds.Tables(1).TableName = "DtData"
						Else
							ds.Tables(0).TableName = "Dtinformation"
						End If
					End If

				End Using


			End If
		Catch ex As Exception
			Response.Write("Error occured ")
            'insert error in error log
            obj.WriteLog("test", "test", CDate(DateTime.Now.ToString()), "MailTest", "Mailtest" + ex.Message)
		End Try
	End Function

    ''' <summary>
    ''' Same steps as SendMail, except that the status is read before the SMTP client block closes.
    ''' </summary>
    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmit.Click
        Try
            Dim walletstatus As String
            Dim emailstatus As String
            Dim newds As DataSet
            walletstatus = "Y"
            emailstatus = Nothing
            newds = New DataSet
            If walletstatus = "Y" Then

                Using MailMessage As New MailMessage()
                    Using SmtpClients As New SmtpClient()
                    SmtpClients.Host = ConfigurationManager.AppSettings("TestMailServer").ToString()
                    SmtpClients.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("TestMailsmtpUserName").ToString(), ConfigurationManager.AppSettings("TestMailsmtpPassword").ToString())
                    SmtpClients.Port = Convert.ToInt32(ConfigurationManager.AppSettings("TestMailsmtpserverport").ToString())
                    SmtpClients.EnableSsl = True
                    MailMessage.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                    MailMessage.Subject = "Test Mail"
                    MailMessage.To.Add(txtMail.Text)
                    Dim sb As New System.Text.StringBuilder

                    sb.Append("This is a test mail")
                    sb.Append("Regards,<br/>")
                    sb.Append("LanroDexKart Support<br/>")
                    MailMessage.IsBodyHtml = True
                    MailMessage.Body = sb.ToString

                    MailMessage.Headers.Add("X-APIHEADER", "TEST MAIL")

                    SmtpClients.Send(MailMessage)
                    ' Read while the client is still open. The result is the same "0", because the
                    ' option is never set.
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
                        ' newds holds one table here, so the Else branch names it "Dtinformation".
                        If newds.Tables.Count > 1 Then
                            newds.Tables(0).TableName = "Dtinformation"
                            newds.Tables(1).TableName = "DtData"
                        Else
                            newds.Tables(0).TableName = "Dtinformation"
                        End If
                    End If
                    End Using

                End Using


            End If
        Catch ex As Exception
            Response.Write("Error occured ")
            'insert error in error log
            obj.WriteLog("test", "test", CDate(DateTime.Now.ToString()), "MailTest", "Mailtest" + ex.Message)
        End Try
    End Sub
End Class
