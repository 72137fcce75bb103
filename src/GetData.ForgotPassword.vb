Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.IO
Imports System.Web.Mail

Imports System.Text
Imports System.Security.Cryptography
Imports System.Web
Imports System.Net.Mail
Imports Newtonsoft.Json

Partial Public Class GetData

    ''' <summary>
    ''' Builds an HTML message for a forgotten password (flag "R", carrying the OTP) or a forgotten
    ''' user ID (flag "U"), picks sender, wording and subject from moduleName and customfund, and
    ''' sends it through a late-bound CDO message. Table index 1 of dsinvdetails must hold a first
    ''' row with the "Email" or "User ID" column the branch reads. Success shows only as a return
    ''' without an exception; failures are logged and rethrown.
    ''' </summary>
    Public Function SendForgotPassword_New(ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal password As String, ByVal flag As String, ByVal OTP As String, ByVal Reqby As String, ByVal moduleName As String, ByVal customfund As String) _
        As String

        Dim objCDOSYSMail As Object = Nothing
        Dim host As String
        Dim FromEmailID, server, emailUsername, emailPass, smtpserverport, smtpusessl, smtpauthenticate, AppSucFndName, customFundDesc As String
        Dim sMsg As StringBuilder
        Try
            AppSucFndName = "mfspins@prisavo.com"

            host = "www.karvymfs.com"
            ' AppSettings returns Nothing for a missing key, so ToString throws here; the Catch
            ' block logs that and rethrows it.
            server = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            emailUsername = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            emailPass = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            smtpserverport = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            ' The value read from the "sendusing" setting goes into smtpusessl and is later
            ' written to the CDO sendusing field.
            smtpusessl = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            ' Starts empty and stays empty when none of the branches below match, so the message
            ' then has no sender address.
            FromEmailID = ""
            ' The description looked up from the fund code is used as the signature and subject
            ' prefix for the fund-specific modules.
            customFundDesc = GetCustomFundDesc(customfund)
            ' moduleName is upper-cased before each comparison, so "trust" and "TRUST" match
            ' alike; the named fund modules also need a non-empty customfund.
            If moduleName.ToUpper = "KARVYMFS" Then
                FromEmailID = System.Configuration.ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString()
            ElseIf moduleName.ToUpper = "DORVIMEX" And customfund <> "" Then
                FromEmailID = System.Configuration.ConfigurationManager.AppSettings("CustomfundEmailId").ToString()
            ElseIf moduleName.ToUpper = "VELNEBEX" And customfund <> "" Then
                FromEmailID = System.Configuration.ConfigurationManager.AppSettings("ElvonexEmailId").ToString()
            ElseIf moduleName.ToUpper = "TRUST" And customfund <> "" Then
                FromEmailID = System.Configuration.ConfigurationManager.AppSettings("TRUSTFrmEmailId").ToString()
            ElseIf moduleName.ToUpper = "" And customfund = "117" Then 'added for custom fund :28/06/2019
                FromEmailID = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_MiraeditSMS").ToString()
            ElseIf moduleName.ToUpper = "" Then
                FromEmailID = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            End If

            sMsg = New StringBuilder
            sMsg.Append("<html><head></head><body>")
            ' The salutation checks fund "117" first, then Reqby "A"; any other Reqby, including
            ' an empty one, gets the investor greeting.
            If customfund = "117" Then
                sMsg.Append("<p>Dear Partner,</p><table>")
            ElseIf Reqby.ToUpper() = "A" Then
                sMsg.Append("<p>Dear Distributor,</p><table>")
            Else
                sMsg.Append("<p>Dear Investor,</p><table>")
            End If

            ' The row opened here is closed by whichever branch appends the body; the "VELNEBEX"
            ' and "117" branches add their own rows instead.
            sMsg.Append("<tr>")
            ' This chain mirrors the sender selection above, with the same conditions in the same
            ' order, so each module's sender and body stay paired.
            If moduleName.ToUpper = "KARVYMFS" Then
                ' Only "R" and "U" add a body row; any other flag leaves the table with just the
                ' greeting and the timestamp.
                If flag.ToUpper = "R" Then
                    sMsg.Append("<td>Your One Time Password (OTP) is :</td><td>" & OTP & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>KFintech Support</p>")
                ElseIf flag.ToUpper = "U" Then
                    ' The user ID comes from the first row of table index 1, so that table needs a
                    ' row and a "User ID" column.
                    sMsg.Append("<td>Userid:</td><td>" & dsinvdetails.Tables(1).Rows(0).Item("User ID") & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>KFintech Support</p>")
                End If

                ' The timestamp uses day/month/year with a 12-hour clock, e.g. 05/03/2024 02:07:09
                ' PM style output.
                sMsg.Append("<P><small><small><i>Sent from KFintech MFS at: " + Date.Now.ToString("dd/MM/yyyy hh:mm:ss ttt") + "</i></p>")
            ElseIf moduleName.ToUpper() = "DORVIMEX" And customfund <> "" Then
                If flag.ToUpper = "R" Then
                    sMsg.Append("<td>Your One Time Password (OTP) is :</td><td>" & OTP & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>" & customFundDesc & " </p>")
                ElseIf flag.ToUpper = "U" Then
                    sMsg.Append("<td>Userid:</td><td>" & dsinvdetails.Tables(1).Rows(0).Item("User ID") & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>" & customFundDesc & " </p>")
                End If

                sMsg.Append("<P><small><small><i>Sent from " & customFundDesc & " at: " + Date.Now.ToString("dd/MM/yyyy hh:mm:ss ttt") + "</i></p>")
            ElseIf moduleName.ToUpper() = "TRUST" And customfund <> "" Then 'Added on 18-Jul-2019 for TRUST MF CUstom fund
                If flag.ToUpper = "R" Then
                    sMsg.Append("<td>Your One Time Password (OTP) is :</td><td>" & OTP & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>" & customFundDesc & " </p>")
                ElseIf flag.ToUpper = "U" Then
                    sMsg.Append("<td>Userid:</td><td>" & dsinvdetails.Tables(1).Rows(0).Item("User ID") & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>" & customFundDesc & " </p>")
                End If

                sMsg.Append("<P><small><small><i>Sent from " & customFundDesc & " at: " + Date.Now.ToString("dd/MM/yyyy hh:mm:ss ttt") + "</i></p>")
            ElseIf moduleName.ToUpper() = "VELNEBEX" And customfund <> "" Then
                If flag.ToUpper = "R" Then
                    ' This module uses a multi-row layout with a confidentiality note instead of
                    ' the shared two-cell OTP row.
                    sMsg.Append("<td>Greetings from Elvonex Mutual!</td></tr>")
                    sMsg.Append("<tr><td>You are in receipt of this email because you requested a password reset for your account. Please enter the below OTP to continue. </td></tr>")
                    sMsg.Append("<tr><td>OTP: " & OTP & "  </td></tr></table><p>Always keep your username and password confidential to prevent any unauthorized access of your account.</p><p>Note: This is an auto generated mail. Please do not reply to this mail.</p><p>regards,<br /><p>" & customFundDesc & " </p>")
                    sMsg.Append("<td><p><small><small><i>sent from " & customFundDesc & " at: " + Date.Now.ToString("dd/MM/yyyy hh:mm:ss ttt") + "</i></p></tr>")

                ElseIf flag.ToUpper = "U" Then
                    Dim userid As String
                    Dim loginURL As String

                    loginURL = ""
                    ' The login link in the "U" message comes from configuration, so changing it
                    ' needs no code change.
                    loginURL = System.Configuration.ConfigurationManager.AppSettings("ElvonexLoginURL").ToString()
                    userid = ""

                    ' Item returns Object and is converted to String on assignment; a DBNull value
                    ' here raises InvalidCastException, which the Catch block logs and rethrows.
                    userid = dsinvdetails.Tables(1).Rows(0).Item("User ID")
                    sMsg.Append("<tr><td>As requested, please find below your Elvonex Mutual User ID. </td></tr>")
                    sMsg.Append("<tr><td><br>USER ID:  " & userid & " </td></tr>")
                    sMsg.Append("<tr><td>Always keep your username and password confidential to prevent any unauthorized access of your account.</td></tr>")
                    sMsg.Append("<tr><td>Didn't request for your User ID? </td></tr>")
                    sMsg.Append("<tr><td>For security reasons, please reset your password! Click here to <a href='" & loginURL & "'>Login</a>.</td></tr>")
                    sMsg.Append("<tr><td>Note: This is an auto generated mail. Please do not reply to this mail.</td></tr>")
                    sMsg.Append("<tr><td></td></tr>")
                    sMsg.Append("<tr><td>Regards,<br>" & customFundDesc & "</td></tr>")
                    sMsg.Append("<tr><td><p><small><small><i>sent from " & customFundDesc & " at: " + Date.Now.ToString("dd/MM/yyyy hh:mm:ss ttt") + "</i></p></td></tr>")
                End If
            ElseIf moduleName.ToUpper = "" And customfund = "117" Then 'added for custom fund :28/06/2019
                ' For fund "117" only the "R" flag writes body rows; a "U" request gets the
                ' greeting alone.
                If flag.ToUpper = "R" Then
                    sMsg.Append("<tr><td>Greetings from Taltevia Asset Mutual Fund !! </td></tr>")
                    sMsg.Append("<tr><td></td></tr>")
                    sMsg.Append("<tr><td>This is with reference to your request for Forgot Password. </td></tr>")
                    sMsg.Append("<tr><td>Please note that your OTP to reset password is : " & OTP & " </td></tr>")
                    sMsg.Append("<tr><td>Should you have any query or require assistance, please do not hesitate to contact us. </td></tr>")
                    ' The contact address shown to the reader is the sender address chosen above
                    ' for fund "117".
                    sMsg.Append("<tr><td>Alternatively, you can also email us at " & FromEmailID & " or call our Toll Free number at 1800-0000-000. </td></tr>")
                    sMsg.Append("<tr><td></td></tr>")
                    sMsg.Append("<tr><td>Warm Regards, </td></tr>")
                    sMsg.Append("<tr><td>Team-Investor Relations</td></tr>")
                    sMsg.Append("<tr><td>Taltevia Asset Mutual Fund</td></tr>")
                End If

            ElseIf moduleName.ToUpper = "" Then
                If flag.ToUpper = "R" Then
                    ' Empty moduleName without fund "117" uses the generic OTP or user ID row with
                    ' a fixed signature.
                    sMsg.Append("<td>Your One Time Password (OTP) is :</td><td>" & OTP & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>LanroDexKart Support</p>")
                ElseIf flag.ToUpper = "U" Then
                    sMsg.Append("<td>Userid:</td><td>" & dsinvdetails.Tables(1).Rows(0).Item("User ID") & " </td></tr></table><p>Thank You for using our Services</p><p>Regards,<br /><p>LanroDexKart Support</p>")
                End If

                sMsg.Append("<P><small><small><i>Sent from Mobile APP LanroDexKart at: " + Date.Now.ToString("dd/MM/yyyy hh:mm:ss ttt") + "</i></p>")
            End If

            Dim objMailAttachments As Object
            ' CreateObject binds to the CDO.Message COM class at run time, so CDO must be
            ' registered on the server and member names are only checked when the line runs.
            objCDOSYSMail = CreateObject("CDO.Message")
            ' The SMTP settings are written to the message's configuration fields and take effect
            ' only after Update is called.
            With objCDOSYSMail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = server
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = smtpusessl
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = emailUsername
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = emailPass
                .Update()
            End With
            With objCDOSYSMail
                .From = FromEmailID
                ' The recipient depends on flag: "R" reads the "Email" column of table index 1,
                ' row 0, while "U" uses the value passed in as password.
                If flag = "R" Then
                    .To = dsinvdetails.Tables(1).Rows(0).Item("Email")
                ElseIf flag = "U" Then
                    .To = password
                End If
                ' The subject follows the same module and fund conditions as the body; any flag
                ' other than "U" gets the "Forgot Password" subject.
                If moduleName.ToUpper() = "KARVYMFS" Then
                    If flag.ToUpper = "U" Then
                        .subject = "KFintech MFS - Forgot User ID"
                    Else
                        .subject = "KFintech MFS - Forgot Password"
                    End If
                Else

                    If moduleName.ToUpper() = "DORVIMEX" And customfund <> "" Then
                        If flag.ToUpper = "U" Then
                            .subject = customFundDesc & " - Forgot User ID"
                        Else
                            .subject = customFundDesc & " - Forgot Password"
                        End If
                    ElseIf moduleName.ToUpper() = "TRUST" And customfund <> "" Then 'Added on 18-Jul-2019 for TRUST MF CUstom fund
                        If flag.ToUpper = "U" Then
                            .subject = customFundDesc & " - Forgot User ID"
                        Else
                            .subject = customFundDesc & " - Forgot Password"
                        End If
                    ElseIf moduleName.ToUpper() = "VELNEBEX" And customfund <> "" Then
                        If flag.ToUpper = "U" Then
                            .subject = customFundDesc & " - Forgot User ID"
                        Else
                            .subject = customFundDesc & " - Forgot Password"
                        End If
                    ElseIf moduleName.ToUpper = "" And customfund = "117" Then 'added for custom fund :28/06/2019
                        ' Fund "117" sets a subject only for flag "R", matching its body branch.
                        If flag.ToUpper = "R" Then
                            .subject = "Taltevia - Forgot Password"
                        End If

                    ElseIf moduleName.ToUpper() = "" Then
                        If flag.ToUpper = "U" Then
                            .subject = "KFintech LanroDexKart - Forgot User ID"
                        Else
                            .subject = "KFintech LanroDexKart - Forgot Password"
                        End If
                    End If

                End If
                ' The body is assigned only after every branch has appended to sMsg.
                .htmlBody = sMsg.ToString
                ' Trim lets a blank or whitespace-only path skip the attachment;
                ' GetRetrievepassworddata always passes an empty string here.
                If attachment.Trim <> "" Then
                    .AddAttachment(attachment)
                End If
            End With
            ' These are the message's own header fields, separate from the SMTP configuration
            ' fields set earlier.
            objMailAttachments = objCDOSYSMail.Fields
            '/////////////////////////////////////////////////////////////////////////////////////////////
            '///This cade introduced to pass Return Path There was a prob to send the email to helpdesk
            '///so related to return path ie., bounce email need to use X-APIHEADER
            '/////////////////////////////////////////////////////////////////////////////////////////////
            objMailAttachments.Item("urn:schemas:mailheader:X-APIHEADER") = "KFinkart_" & OTP & "_All_123456_" & OTP
            ' Update commits the custom header; the OTP appears twice in its value around fixed
            ' text, so each send gets a distinct header.
            objMailAttachments.Update()
            objMailAttachments = Nothing
            '/////////////////////////////////////////////////////////////////////////////////////////////
            objCDOSYSMail.Send()
            ' Reached only after a successful Send, so in the Catch block a non-Nothing object
            ' means the failure came after creation.
            objCDOSYSMail = Nothing
        Catch exp As Exception
            ' The subject is logged when the CDO object exists, otherwise an empty string; the
            ' fixed label "SendConfMail" identifies this call site in the log.
            WriteLog(exp.Message, exp.Source, Date.Now.ToString, "SendConfMail", If(objCDOSYSMail IsNot Nothing, objCDOSYSMail.subject, ""))
            ' Throw rethrows the same exception with its stack, so GetRetrievepassworddata sees
            ' the failure and returns its error dataset.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Checks the recovery details through a stored procedure and, when a second result set comes
    ''' back, mails the OTP before returning the first result set only. The stored procedure's
    ''' result shape decides whether a mail goes out; the caller never receives the user data.
    ''' </summary>
    Public Function GetRetrievepassworddata(ByVal userid As String, ByVal hintquestion As String, ByVal hintanswer As String, ByVal emailid As String, ByVal OTP As String, ByVal ReqBy As String, _
                                        ByVal moduleName As String, ByVal customfund As String) As DataSet

        Try
            Dim dsDetails As New DataSet
            Dim SqlCmd As New System.Data.SqlClient.SqlCommand

            Dim PrisavoMFS As String = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            ' The connection string is decoded from the "KARVYMFS" setting with the "KBCONSTR"
            ' key; Fill opens and closes this connection itself.
            Dim sqlConnection1 As New SqlClient.SqlConnection(TamperProofStringDecode(PrisavoMFS, "KBCONSTR"))
            Dim sqlDa As New SqlClient.SqlDataAdapter("ValneTia_ForgotuiddetailsV13_V17", sqlConnection1)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure

            sqlDa.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 50).Value = userid
            ' Concatenating with "" turns a Nothing argument into an empty string, so the hint
            ' question and answer never reach the procedure as Nothing.
            sqlDa.SelectCommand.Parameters.Add("@i_hintquestion", SqlDbType.VarChar, 200).Value = hintquestion & ""
            sqlDa.SelectCommand.Parameters.Add("@i_hintanswer", SqlDbType.VarChar, 100).Value = hintanswer & ""
            sqlDa.SelectCommand.Parameters.Add("@i_emailid", SqlDbType.VarChar, 100).Value = emailid
            sqlDa.SelectCommand.Parameters.Add("@i_otp", SqlDbType.VarChar, 20).Value = OTP
            sqlDa.SelectCommand.Parameters.Add("@i_reqby", SqlDbType.VarChar, 20).Value = ReqBy 'Added this param for A-Investor, C-Corporate
            sqlDa.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund 'Added this param for customfund
            ' The timeout is in seconds, so the procedure may run for up to ten minutes before the
            ' call fails.
            sqlDa.SelectCommand.CommandTimeout = 600
            sqlDa.Fill(dsDetails)

            ' A second result set is treated as the matched user's data, which the mail step reads
            ' for the recipient address.
            If dsDetails.Tables.Count > 1 Then
                dsDetails.Tables(0).TableName = "Dtinformation"
                dsDetails.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ' Setting the flag on Rows(0) needs the first result set to have at least one row;
                ' with none, the exception leads to the error dataset.
                dsDetails.Tables(0).Rows(0).Item("EncryptionFlag") = "N"
                dsDetails.Tables(1).TableName = "DtData"
                ' Flag "R" with empty password and attachment makes the mail go to the "Email"
                ' column of DtData and carry the OTP.
                SendForgotPassword_New(dsDetails, "", "", "R", OTP, ReqBy, moduleName, customfund)
                ' Table index 1 is removed only after the mail is sent, so the caller receives
                ' just Dtinformation and never the user's details.
                dsDetails.Tables.RemoveAt(1)
            Else
                ' With a single result set no mail is sent and the table is only renamed for the
                ' caller.
                dsDetails.Tables(0).TableName = "Dtinformation"
            End If

            Return dsDetails
        Catch ex As Exception
            ' Every failure, including a rethrown mail error, is turned into the error dataset
            ' with code 100 and a generic message, so callers never see an exception.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

End Class
