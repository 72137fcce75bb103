Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Text
Imports System.Web
Imports System.Security.Cryptography
Imports System.Net
Imports System.Web.Script.Serialization
Imports System.Net.Mail
Imports System.Web.Services
Imports System.Security.Cryptography.X509Certificates
Imports DotNetIntegrationKit


Partial Public Class GetData

    ''' <summary>
    ''' Sends an HTML email holding the OTP to the given address, but only when the database lookup
    ''' marks the address with EncryptionFlag "Y". It returns that lookup's DataSet with its tables
    ''' renamed on success, or the set from GetErrorcode(100, ...) if any step throws.
    ''' </summary>
    Function fnEmailOTP(ByVal email As String, ByVal otp As String, ByVal modulename As String, customfund As String) As DataSet
        Dim custfundDesc As String = ""

        Dim ds As New DataSet
        Dim objEn As New EncodingDecoding
        Dim msg As New MailMessage
        Dim strErrCode As String
        Try
            strErrCode = Nothing
            ' The address may arrive URL-encoded. It is decoded once here, so the database lookup,
            ' the catch-block log and the To field all use the same plain text.
            email = HttpUtility.UrlDecode(email)
            ds = fnCheckEmail(email)

            ' The description is fetched whether or not customfund is empty. It is only used in
            ' the DORVIMEX and VELNEBEX branches below.
            custfundDesc = GetCustomFundDesc(customfund)

            ' This assumes the lookup returned at least one row with an EncryptionFlag column. A
            ' missing table, row or column throws, and the Catch turns that into the error set.
            ' Any value other than "Y" skips sending and goes to the Else branch.
            If ds.Tables(0).Rows(0)("EncryptionFlag") = "Y" Then

                ' Host, credentials and port all come from appSettings. A missing key fails on
                ' ToString, and a non-numeric smtpserverport fails in Convert.ToInt32; both end in
                ' the Catch before anything is sent.
                Using objSmtp As New SmtpClient
                objSmtp.Host = System.Configuration.ConfigurationManager.AppSettings.Item("Server").ToString()
                objSmtp.Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings.Item("smtpUserName").ToString(), System.Configuration.ConfigurationManager.AppSettings.Item("smtpPassword").ToString())
                objSmtp.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings.Item("smtpserverport").ToString())
                objSmtp.EnableSsl = True
                ' VB's And evaluates both sides, so modulename.ToUpper runs even when customfund
                ' is empty. A Nothing modulename therefore throws and lands in the Catch. The
                ' sender is set only for the three module and fund combinations tested here.
                If customfund <> "" And modulename.ToUpper = "DORVIMEX" Then
                    msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings.Item("CustomfundEmailId").ToString())
                ElseIf customfund <> "" And modulename.ToUpper = "VELNEBEX" Then
                    msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings.Item("ElvonexEmailId").ToString())
                ElseIf modulename.ToUpper = "" Then
                    msg.From = New System.Net.Mail.MailAddress(System.Configuration.ConfigurationManager.AppSettings.Item("frmEmailid").ToString())
                End If

                msg.To.Add(email)
                ' These conditions mirror the sender choice, so the subject matches the sender.
                ' For example, customfund "X" with module "dorvimex" gives the subject "<fund
                ' description> Email Verification".
                If customfund <> "" And modulename.ToUpper = "DORVIMEX" Then
                    msg.Subject = custfundDesc + " Email Verification"
                ElseIf customfund <> "" And modulename.ToUpper = "VELNEBEX" Then
                    msg.Subject = custfundDesc + " Email Verification"
                ElseIf modulename.ToUpper = "KARVYMFS" Then
                    msg.Subject = "KFintech MFS Email Verification"
                ElseIf modulename.ToUpper = "" Then
                    msg.Subject = "KFintech LanroDexKart Email Verification"
                End If

                Dim strMail As New StringBuilder
                strMail.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                ' The OTP is HTML-encoded so that any markup characters in it show as text in the
                ' HTML body.
                strMail.Append("<tr><td><span>The One Time Password (OTP) is " + HttpUtility.HtmlEncode(otp) + ".</b></span></td></tr><tr><td><br></td></tr>")
                strMail.Append("<td>&nbsp;</td></tr><tr><td style='font-family: trebuchet ms; font-size: 13px'>Sincerely,</td></tr><tr>")

                ' This signature line follows the same module and fund conditions as the subject.
                ' The Regards block below repeats them.
                If customfund <> "" And modulename.ToUpper = "DORVIMEX" Then
                    strMail.Append("<td span style='font-family: trebuchet ms; font-size: 13px'><b>– " + custfundDesc + "</b></td></tr>")
                ElseIf customfund <> "" And modulename.ToUpper = "VELNEBEX" Then
                    strMail.Append("<td span style='font-family: trebuchet ms; font-size: 13px'><b>– " + custfundDesc + "</b></td></tr>")
                ElseIf modulename.ToUpper = "KARVYMFS" Then
                    strMail.Append("<td span style='font-family: trebuchet ms; font-size: 13px'><b>– KFintech MFS</b></td></tr>")
                ElseIf modulename.ToUpper = "" Then
                    strMail.Append("<td span style='font-family: trebuchet ms; font-size: 13px'><b>– KFintech LanroDexKart</b></td></tr>")
                End If

                strMail.Append("</table>")
                strMail.Append("Regards,<br/>")

                If customfund <> "" And modulename.ToUpper = "DORVIMEX" Then
                    strMail.Append(custfundDesc + "<br/>")
                ElseIf customfund <> "" And modulename.ToUpper = "VELNEBEX" Then
                    strMail.Append(custfundDesc + "<br/>")
                ElseIf modulename.ToUpper = "KARVYMFS" Then
                    strMail.Append("KFintech MFS<br/>")
                ElseIf modulename.ToUpper = "" Then
                    strMail.Append("KFintech LanroDexKart<br/>")
                End If


                msg.IsBodyHtml = True
                msg.Body = strMail.ToString()

                ' The custom header carries the raw OTP twice around fixed text. It does not use
                ' the HTML-encoded form.
                msg.Headers.Add("X-APIHEADER", "KFinkart_FnEmailOtp" + otp + "_All_123456_" + otp)

                ' Send throws on SMTP failure, which skips everything below and returns the error
                ' set. The Using block disposes the client right after sending.
                objSmtp.Send(msg)
                End Using
                ' msg never sets DeliveryNotificationOptions, so it keeps its default None. VB
                ' converts that to "0", so this branch runs whenever Send returned without
                ' throwing.
                strErrCode = msg.DeliveryNotificationOptions
                If strErrCode = "0" Then
                    ' The tables are renamed again to the same names fnCheckEmail already gave
                    ' them. Callers therefore see Dtinformation and, if present, DtData.
                    If ds.Tables.Count > 1 Then
                        ds.Tables.Item(0).TableName = "Dtinformation"
                        ds.Tables.Item(1).TableName = "DtData"
                    Else
                        ds.Tables.Item(0).TableName = "Dtinformation"
                    End If
                    Return ds

                End If
            Else
                ' The flag is not "Y", so no mail is sent and the lookup result is returned as it
                ' is.
                ds.Tables.Item(0).TableName = "Dtinformation"
                Return ds
            End If
            Return ds
        Catch ex As Exception
            ' The decoded address is logged with the exception, and the raw exception message is
            ' passed back to the caller in the error set.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "", email)
            Return GetErrorcode(100, ex.Message.ToString())
        Finally
            ' Finally runs on every return path, including the early Returns. It disposes the
            ' message only after the return value has been chosen.
            If Not msg Is Nothing Then msg.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Runs the email lookup procedure and returns its result sets named Dtinformation and DtData.
    ''' On any exception it returns a generic error set.
    ''' </summary>
    Public Function fnCheckEmail(ByVal email As String) As DataSet
        Try
            Dim objEn As New EncodingDecoding
            Dim cn As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim dbconnection As String = ""

            dbconnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The connection string is stored encoded under the KBOLT setting and decoded with the
            ' KBCONSTR key before use.
            cn = New SqlConnection(TamperProofStringDecode(dbconnection, "KBCONSTR"))
            Dim da As SqlDataAdapter = New SqlDataAdapter("ktrack_checkemail_v17", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The parameter is VarChar(50), so a longer address is cut to 50 characters before it
            ' reaches the procedure.
            da.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 50).Value = email
            ' The timeout is in seconds, so a slow procedure can block this call for up to ten
            ' minutes.
            da.SelectCommand.CommandTimeout = 600
            ' Fill opens and closes the connection itself, so no explicit Open or Close is needed
            ' here.
            da.Fill(ds)

            ' The first result set is always named Dtinformation, and a second one, if any, is
            ' named DtData. If the procedure returns no result sets, Item(0) throws and the Catch
            ' handles it.
            If ds.Tables.Count > 1 Then
                ds.Tables.Item(0).TableName = "Dtinformation"
                ds.Tables.Item(1).TableName = "DtData"
            Else
                ds.Tables.Item(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Unlike the OTP senders, this Catch hides ex.Message from the caller and logs the
            ' address wrapped in single quotes.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "", "'" + email + "'")
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Does the same as fnEmailOTP but checks the address through fnCheckEmail_New, which also
    ''' receives the OTP and fund. For KARVYMFS with a mobile number, it also inserts an SMS log row
    ''' after the email is sent.
    ''' </summary>
    Function fnEmailOTP_New(ByVal email As String, ByVal otp As String, ByVal modulename As String, customfund As String, mobile As String) As DataSet
        Dim custfundDesc As String = ""

        Dim ds As New DataSet
        Dim objEn As New EncodingDecoding
        Dim msg As New MailMessage
        Dim strErrCode As String
        Try
            strErrCode = Nothing
            email = HttpUtility.UrlDecode(email)


            custfundDesc = GetCustomFundDesc(customfund)

            ' The OTP and customfund are passed to the lookup as well. Sending depends on the
            ' Error_code and Flg values it returns.
            ds = fnCheckEmail_New(email, otp, modulename, customfund)

            ' Tables(1) must exist, so a lookup that returns a single table throws and returns the
            ' error set. If there is no Flg column, the lookup result is returned unchanged with
            ' no email sent.
            If ds.Tables(1).Columns.Contains("Flg") = True Then
                ' The email is sent only when the first table reports Error_code "0" and the
                ' second reports Flg "Y". The first row of each table is read.
                If ds.Tables(0).Rows(0)("Error_code") = "0" And ds.Tables(1).Rows(0)("Flg") = "Y" Then


                    Using objSmtp As New SmtpClient
                    objSmtp.Host = System.Configuration.ConfigurationManager.AppSettings.Item("Server").ToString()
                    objSmtp.Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings.Item("smtpUserName").ToString(), System.Configuration.ConfigurationManager.AppSettings.Item("smtpPassword").ToString())
                    objSmtp.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings.Item("smtpserverport").ToString())
                    objSmtp.EnableSsl = True
                    ' Compared with fnEmailOTP, TRUST with a fund gets its own sender, and
                    ' KARVYMFS shares frmEmailid with the empty module. TRUST has no subject
                    ' branch below.
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings.Item("CustomfundEmailId").ToString())
                    ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                        msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings.Item("ElvonexEmailId").ToString())
                    ElseIf modulename.ToUpper = "TRUST" And customfund <> "" Then
                        msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings.Item("TRUSTFrmEmailId").ToString())
                    ElseIf modulename = "" Or modulename.ToUpper = "KARVYMFS" Then
                        msg.From = New System.Net.Mail.MailAddress(System.Configuration.ConfigurationManager.AppSettings.Item("frmEmailid").ToString())
                    End If
                    msg.To.Add(email)
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        msg.Subject = custfundDesc + " Email Verification"
                    ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                        msg.Subject = custfundDesc + " Email Verification"
                    ElseIf modulename.ToUpper = "KARVYMFS" Then
                        msg.Subject = "KFintech MFS Email Verification"
                    ElseIf modulename = "" Then
                        msg.Subject = "KFintech LanroDexKart Email Verification"
                    End If

                    ' This body has no Sincerely block; it contains only the OTP line and the
                    ' Regards signature.
                    Dim strMail As New StringBuilder
                    strMail.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                    strMail.Append("<tr><td><span>The One Time Password (OTP) is " + HttpUtility.HtmlEncode(otp) + ".</b></span></td></tr><tr><td><br></td></tr>")
                    strMail.Append("</table>")
                    strMail.Append("Regards,<br/>")
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        strMail.Append(custfundDesc + "<br/>")
                    ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                        strMail.Append(custfundDesc + "<br/>")
                    ElseIf modulename.ToUpper = "KARVYMFS" Then
                        strMail.Append("KFintech MFS<br/>")
                    ElseIf modulename = "" Then
                        strMail.Append("KFintech LanroDexKart<br/>")
                    End If
                    msg.IsBodyHtml = True
                    msg.Body = strMail.ToString()

                    ' As in fnEmailOTP, the header embeds the unencoded OTP twice. Only the prefix
                    ' text differs.
                    msg.Headers.Add("X-APIHEADER", "KFinkart_fnEmailOTP_New" + otp + "_All_123456_" + otp)

                    objSmtp.Send(msg)
                    End Using
                    ' DeliveryNotificationOptions is left at None here too, so "0" means Send
                    ' finished without throwing.
                    strErrCode = msg.DeliveryNotificationOptions
                    If strErrCode = "0" Then
                        If ds.Tables.Count > 1 Then
                            ds.Tables.Item(0).TableName = "Dtinformation"
                            ds.Tables.Item(1).TableName = "DtData"
                        Else
                            ds.Tables.Item(0).TableName = "Dtinformation"
                        End If

                        ' The SMS log is written only for KARVYMFS with a non-empty mobile number.
                        ' An exception here still returns the error set, even though the email has
                        ' already been sent.
                        If mobile <> "" And modulename.ToUpper = "KARVYMFS" Then

                            Dim dssms As New DataSet
                            Dim cmdsms As New SqlCommand

                            ' This uses a separate encoded connection setting (MFDWEB), decoded
                            ' with the same key as the lookups.
                            Dim dbconnectionsms As String = ConfigurationManager.AppSettings("MFDWEB").ToString()
                            Dim cnsms = New SqlConnection(TamperProofStringDecode(dbconnectionsms, "KBCONSTR"))

                            Dim dasms As SqlDataAdapter = New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", cnsms)
                            dasms.SelectCommand.CommandType = CommandType.StoredProcedure
                            ' Folio and IH number are fixed at "0", and fund, transaction number
                            ' and transaction type are empty. Only the mobile number, OTP, fund
                            ' and message vary.
                            dasms.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = "0"
                            dasms.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = ""
                            dasms.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = ""
                            dasms.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = ""
                            dasms.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
                            dasms.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = mobile
                            dasms.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = otp
                            dasms.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
                            ' Under the enclosing condition the module is KARVYMFS, so @i_Msg
                            ' takes the last branch. For OTP 482913 it is "Dear Investor, Your One
                            ' Time Password (OTP) is 482913 - KFintech."
                            If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                                dasms.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " + otp + "."

                            ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                                dasms.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " + otp + "."

                            ElseIf modulename.ToUpper = "" Or modulename.ToUpper = "KARVYMFS" Then
                                dasms.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " + otp + " - KFintech."

                            End If

                            dasms.SelectCommand.CommandTimeout = 1000
                            ' Fill executes the insert procedure. The filled dssms is not read,
                            ' and ds is returned unchanged.
                            dasms.Fill(dssms)


                        End If
                        Return ds
                    End If
                Else
                    ' The error code is not "0" or Flg is not "Y", so no mail is sent. The first
                    ' table is renamed and the set falls through to the final Return.
                    ds.Tables.Item(0).TableName = "Dtinformation"
                End If
            End If

            ' This is also reached after a send whose strErrCode is not "0". In that case the
            ' tables keep the names fnCheckEmail_New gave them.
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "", email)
            Return GetErrorcode(100, ex.Message.ToString())
        Finally
            If Not msg Is Nothing Then msg.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Works like fnCheckEmail but calls the newer procedure with the OTP and fund. It names the
    ''' result sets the same way and returns the same generic error set on failure.
    ''' </summary>
    Public Function fnCheckEmail_New(ByVal email As String, OTP As String, modulename As String, customfund As String) As DataSet
        Try
            Dim objEn As New EncodingDecoding
            Dim cn As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim dbconnection As String = ""

            dbconnection = ConfigurationManager.AppSettings("KBOLT").ToString()
            cn = New SqlConnection(TamperProofStringDecode(dbconnection, "KBCONSTR"))
            Dim da As SqlDataAdapter = New SqlDataAdapter("ktrack_checkemail_email_V17", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 50).Value = email
            ' The OTP is limited to 20 characters and customfund to 10. Longer values are
            ' truncated before they reach the procedure.
            da.SelectCommand.Parameters.Add("@i_otp", SqlDbType.VarChar, 20).Value = OTP
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 600
            da.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables.Item(0).TableName = "Dtinformation"
                ds.Tables.Item(1).TableName = "DtData"
            Else
                ds.Tables.Item(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "", "'" + email + "'")
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function

End Class
