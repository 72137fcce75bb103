Imports System
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Math
Imports System.Security.Cryptography

Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Services.Protocols
Imports System.Data.OleDb

Imports System.Security.Cryptography.X509Certificates

Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Web.HttpServerUtility
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Web
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Linq
Imports System.Web.HttpContext

Partial Public Class GetData

    ''' <summary>
    ''' Runs stored procedures as functions that return DataSets, all following one pattern. Each
    ''' reads an app setting, decodes it with TamperProofStringDecode under the "KBCONSTR" key into
    ''' a SQL connection string, and fills a DataSet through a SqlDataAdapter. It then renames the
    ''' first one or two result tables to "Dtinformation" and "DtData" so callers can find them by
    ''' name. On any exception it logs through WriteLog_WithRef with the request number and a
    ''' query-string summary of the inputs, then returns GetErrorcode's code-100 DataSet.
    ''' SendOTP_EmailandMob mails an OTP before writing a database log row, and TestMail sends a
    ''' diagnostic message and returns a status string.
    ''' </summary>
    Public Function GetFolioDetailsByFund(ByVal ReqNo As String, ByVal fund As String, ByVal folio As String) As DataSet
        Dim bencr As EncodingDecoding
        Dim ds, dsError As DataSet
        Dim objCommand As New System.Data.SqlClient.SqlCommand
        Dim objConnection As SqlConnection
        Dim dataAdapter As SqlDataAdapter
        Dim queryString, str As String
        Try
            bencr = New EncodingDecoding
            ds = New DataSet
            ' Folio lookups read the "KBOLT" setting. If that key is absent, AppSettings returns
            ' Nothing and ToString throws, which the Catch turns into the code-100 error set.
            str = ConfigurationManager.AppSettings("KBOLT").ToString
            ' The stored setting must be decoded with the same "KBCONSTR" key used by every method
            ' here before SqlConnection can parse it. The connection is never opened explicitly
            ' because Fill opens a closed connection itself and closes it again afterwards.
            objConnection = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            dataAdapter = New SqlDataAdapter("KMFS_visualimpaire", objConnection)
            dataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Fund is declared as VarChar of size 5, so a longer value is cut to its first five
            ' characters when sent. Folio has no size, so its length is taken from the value.
            dataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 5).Value = fund
            dataAdapter.SelectCommand.Parameters.Add("@folio", SqlDbType.VarChar).Value = folio
            ' A 1000-second timeout lets long-running procedures finish instead of failing at the
            ' 30-second default.
            dataAdapter.SelectCommand.CommandTimeout = 1000
            ' Fill adds one DataTable per result set the procedure returns, in the order they are
            ' returned.
            dataAdapter.Fill(ds)
            ' With two or more result sets, only the first two are renamed and later tables keep
            ' default names such as Table2. If the procedure returns no result set, Tables(0)
            ' throws, so the call ends in the Catch and returns the error set.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log text mirrors the inputs as a query string. For example, fund "K1" and folio
            ' "123" give "fund=K1&folio=123".
            queryString = "fund=" + fund & "&" & "folio=" + folio
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "KMFS_visualimpaire", queryString)
            ' The caller still gets a DataSet rather than an exception. The request number is
            ' placed directly in front of the message with no separator.
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Runs the save procedure for a fund and folio with the same flow and table naming as
    ''' GetFolioDetailsByFund. Only the choice of connection setting differs.
    ''' </summary>
    Public Function Visualimpaire_Save(ByVal ReqNo As String, ByVal fund As String, ByVal folio As String) As DataSet
        Dim bencr As EncodingDecoding
        Dim ds, dsError As DataSet
        Dim objCommand As New System.Data.SqlClient.SqlCommand
        Dim objConnection As SqlConnection
        Dim dataAdapter As SqlDataAdapter
        Dim queryString, str As String
        Try
            bencr = New EncodingDecoding
            ds = New DataSet
            ' The trimmed fund code itself is used as the app-setting key, so each fund can point
            ' at its own database. A fund with no matching key makes ToString throw, and the call
            ' returns the code-100 error set. The untrimmed value is still what is passed as
            ' @fund.
            str = ConfigurationManager.AppSettings(fund.Trim()).ToString
            objConnection = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            dataAdapter = New SqlDataAdapter("KMFS_visualimpaire_save", objConnection)
            dataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            dataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 5).Value = fund
            dataAdapter.SelectCommand.Parameters.Add("@folio", SqlDbType.VarChar).Value = folio
            dataAdapter.SelectCommand.CommandTimeout = 1000
            dataAdapter.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            queryString = "fund=" + fund & "&" & "folio=" + folio
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "KMFS_visualimpaire_save", queryString)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Sends an OTP by email when an address is given, then records the OTP and mobile number
    ''' through an SMS log procedure. The log row is written whether or not email was requested, and
    ''' the method returns that procedure's result tables.
    ''' </summary>
    Public Function SendOTP_EmailandMob(ByVal ReqNo As String, ByVal email As String, ByVal mobile As String, ByVal otp As String, ByVal customfund As String, ByVal modulename As String, ByVal userid As String, ByVal AutoRead As String) As DataSet
        Try
            ' An empty email skips mailing entirely, so a mobile-only request goes straight to the
            ' database log.
            If email <> "" Then
                Dim ekRead As String = "Y"
                Dim bencr As New EncodingDecoding
                Dim msg As New MailMessage
                Try
                    ' ekRead is set to "Y" just above, so this branch runs whenever an email
                    ' address is present.
                    If ekRead = "Y" Then
                        ' Host, credentials, port and sender all come from app settings. A missing
                        ' key or a non-numeric port throws here; the Finally disposes the message
                        ' and the outer Catch returns the error set.
                        Using client As New SmtpClient
                        client.Host = ConfigurationManager.AppSettings("Server").ToString
                        client.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString, ConfigurationManager.AppSettings("smtpPassword").ToString)
                        client.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString)
                        client.EnableSsl = True
                        msg.From = New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString)
                        msg.Subject = "KFintech LanroDexKart OTP"
                        msg.To.Add(email)
                        Dim bstr As New StringBuilder
                        ' AutoRead "N" or empty selects the plain body, and any other value
                        ' selects the variant with extra text before and after the OTP. A Nothing
                        ' AutoRead throws at ToUpper and ends in the outer Catch.
                        If AutoRead.ToUpper = "N" Or AutoRead.ToUpper = "" Then
                            bstr.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                            ' The OTP is HTML-encoded before being placed in the body, so
                            ' characters such as < or & show literally instead of being read as
                            ' markup.
                            bstr.Append("<tr><td><span>The One Time Password (OTP) is " & HttpUtility.HtmlEncode(otp) & ".</b></span></td></tr><tr><td><br></td></tr>")
                        Else
                            bstr.Append("<table width='85%'><tr><td><span>%26lt;%23%26gt; Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                            bstr.Append("<tr><td><span>The One Time Password (OTP) is " & HttpUtility.HtmlEncode(otp) & ".6eUAHACpk0P</b></span></td></tr><tr><td><br></td></tr>")
                        End If

                        bstr.Append("</table>")
                        bstr.Append("Regards,<br/>")
                        bstr.Append("LanroDexKart Support<br/>")
                        msg.IsBodyHtml = True
                        msg.Body = bstr.ToString
                        ' The custom header joins fixed segments and the OTP with underscores,
                        ' with the OTP as both the second and the fifth segment.
                        msg.Headers.Add("X-APIHEADER", "KFinkart" & "_" & otp & "_" & "All" & "_" & "123456" & "_" & otp)
                        ' Send is synchronous, so an SMTP failure throws here. That skips the
                        ' database log below, and no row is written for a failed email.
                        client.Send(msg)
                        End Using
                    End If
                Finally
                    ' The message is created outside the Using block that owns the client, so it
                    ' is disposed here whether or not sending succeeded.
                    If Not msg Is Nothing Then msg.Dispose()
                End Try
            End If

            Dim dtOTP As DataSet
            dtOTP = New DataSet
            Dim com As New SqlCommand()
            Dim conn As SqlConnection
            ' The log goes to the database named by the "MFDWEB" setting, decoded the same way as
            ' the other connection strings.
            Dim connstr As String = System.Configuration.ConfigurationManager.AppSettings("MFDWEB").ToString
            conn = New SqlConnection(TamperProofStringDecode(connstr, "KBCONSTR"))
            Dim sqladap As New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", conn)
            sqladap.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The transaction fields are passed fixed values ("0" and an empty fund), so only the
            ' mobile, OTP, custom fund and message text vary per request.
            sqladap.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = "0"
            sqladap.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = ""
            sqladap.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = "0"
            sqladap.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = "0"
            sqladap.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            sqladap.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = mobile
            sqladap.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = otp
            sqladap.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            ' The logged message has its own plain-text wording rather than the HTML email body,
            ' and it must fit the 150-character parameter.
            sqladap.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & otp & " - KFintech."
            sqladap.SelectCommand.CommandTimeout = 1000
            sqladap.Fill(dtOTP)
            ' Uses the same table naming as the other methods, so callers read this log result the
            ' same way.
            If dtOTP.Tables.Count > 1 Then
                dtOTP.Tables(0).TableName = "Dtinformation"
                dtOTP.Tables(1).TableName = "DtData"
            Else
                dtOTP.Tables(0).TableName = "Dtinformation"
            End If
            Return dtOTP

        Catch ex As Exception
            ' The error log records only email and mobile; the OTP itself is left out of it.
            Dim queryString As String = "email=" + email & "&" & "mobile=" + mobile
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "KMFS_visualimpaire_save", queryString)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Saves a transaction rating together with the caller's identity and device details, and
    ''' returns the procedure's result tables.
    ''' </summary>
    Public Function TrxnRatingSave(ByVal ReqNo As String, ByVal userid As String, ByVal name As String, ByVal mobile As String, ByVal rating As String,
                                   ByVal comment As String, ByVal imei As String, ByVal version As String, ByVal os As String, ByVal redirectionFlag As String) As DataSet
        Dim bencr As EncodingDecoding
        Dim ds, dsError As DataSet
        Dim objCommand As New System.Data.SqlClient.SqlCommand
        Dim objConnection As SqlConnection
        Dim dataAdapter As SqlDataAdapter
        Dim queryString, str As String
        Try
            bencr = New EncodingDecoding
            ds = New DataSet
            str = ConfigurationManager.AppSettings("KARVYMFS").ToString
            objConnection = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            dataAdapter = New SqlDataAdapter("ktrack_transaction_rating_save", objConnection)
            dataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Parameter sizes bound each value. For example, a comment over 1000 characters or a
            ' version over 10 is cut when sent, while rating has no size and passes through whole.
            dataAdapter.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 60).Value = userid
            dataAdapter.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = name
            dataAdapter.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 25).Value = mobile
            dataAdapter.SelectCommand.Parameters.Add("@rating", SqlDbType.VarChar).Value = rating
            dataAdapter.SelectCommand.Parameters.Add("@comment", SqlDbType.VarChar, 1000).Value = comment
            dataAdapter.SelectCommand.Parameters.Add("@imei", SqlDbType.VarChar, 50).Value = imei
            dataAdapter.SelectCommand.Parameters.Add("@version", SqlDbType.VarChar, 10).Value = version
            dataAdapter.SelectCommand.Parameters.Add("@os", SqlDbType.VarChar, 25).Value = os
            dataAdapter.SelectCommand.Parameters.Add("@redirectionflag", SqlDbType.VarChar, 5).Value = redirectionFlag
            dataAdapter.SelectCommand.CommandTimeout = 1000
            dataAdapter.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Every input, including the free-text comment, is copied into the log string, so the
            ' log line grows with the comment's length.
            queryString = "userid=" + userid & "&" & "name=" + name & "&" & "mobile=" + mobile & "&" & "rating=" + rating & "&" & "comment=" + comment &
                          "&" & "imei=" + imei & "&" & "version=" + version & "&" & "os=" + os & "&" & "redirectionflag=" + redirectionFlag
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "ktrack_transaction_rating_save", queryString)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Stores a redemption limit for a fund and account number along with the PAN and user id,
    ''' using the same flow as the other save methods.
    ''' </summary>
    Public Function KtrackRedLmtSave(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String, ByVal limit As String,
                                     ByVal pan As String, ByVal userid As String) As DataSet
        Dim bencr As EncodingDecoding
        Dim ds, dsError As DataSet
        Dim objCommand As New System.Data.SqlClient.SqlCommand
        Dim objConnection As SqlConnection
        Dim dataAdapter As SqlDataAdapter
        Dim queryString, str As String
        Try
            bencr = New EncodingDecoding
            ds = New DataSet
            str = ConfigurationManager.AppSettings("KARVYMFS").ToString
            objConnection = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            dataAdapter = New SqlDataAdapter("ktrack_redemption_limit_save", objConnection)
            dataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            ' None of these parameters has a size, so each length is taken from its value. Limit
            ' is passed as text, and no numeric check happens on this side.
            dataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar).Value = fund
            dataAdapter.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar).Value = acno
            ' The procedure parameter is named @limt, and this name must match it exactly for the
            ' value to bind.
            dataAdapter.SelectCommand.Parameters.Add("@limt", SqlDbType.VarChar).Value = limit
            dataAdapter.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar).Value = pan
            dataAdapter.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar).Value = userid
            dataAdapter.SelectCommand.CommandTimeout = 1000
            dataAdapter.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            queryString = "Fund=" + fund & "&" & "Acno=" + acno & "&" & "Limit=" + limit & "&" & "Pan=" + pan & "&" & "UserId=" + userid
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "ktrack_redemption_limit_save", queryString)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function
    ''' <summary>
    ''' Sends a diagnostic email through the "Server89" host and appends the port and user name in
    ''' use to the supplied content. Each stage is logged through Ktrack_SaveLinkLog. The method
    ''' returns "SUCCESS1" after a send and "FAIL" after any exception.
    ''' </summary>
    Public Function TestMail(ByVal email As String, Content As String, credential As String) As String
        Try
            Dim ekRead As String = "Y"
            Dim dsresult As New DataSet
            Dim bencr As New EncodingDecoding
            Dim msg As New MailMessage
            Try
                Dim password As String = Nothing
                email = HttpUtility.UrlDecode(email)
                Using client As New SmtpClient
                client.Host = ConfigurationManager.AppSettings("Server89").ToString
                client.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString)
                ' An empty credential uses the default SMTP account and "89" uses the alternate
                ' one. Any other value sets no credentials and adds nothing to the content. In
                ' both named cases the content gains the port and user name, with the password
                ' shown as four asterisks.
                If credential = "" Then
                    client.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString, ConfigurationManager.AppSettings("smtpPassword").ToString)
                    Content = Content + "|Port =" & client.Port.ToString + "|Username =" & CType(client.Credentials, NetworkCredential).UserName.ToString + "|Password =" & "****"
                ElseIf credential = "89" Then
                    client.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserNamecomfal89").ToString, ConfigurationManager.AppSettings("smtpPasswordcomfal89").ToString)
                    Content = Content + "|Port =" & client.Port.ToString + "|Username =" & CType(client.Credentials, NetworkCredential).UserName.ToString + "|Password =" & "****"
                End If
                client.EnableSsl = True
                ' The sender address comes from its own setting, separate from the one
                ' SendOTP_EmailandMob uses.
                msg.From = New MailAddress(ConfigurationManager.AppSettings("ElvonexEmailId_New1").ToString)
                msg.To.Add(email)
                Dim bstr As New StringBuilder
                bstr.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                ' The content, which by now may include the port and user name, is HTML-encoded
                ' before it is inserted.
                bstr.Append("<tr><td><span>Content is " & HttpUtility.HtmlEncode(Content) & "</b></span></td></><tr><td><br></td></tr>")
                bstr.Append("</table>")
                bstr.Append("Regards,<br/>")
                msg.Subject = "My TestMAil"
                msg.IsBodyHtml = True
                msg.Body = bstr.ToString
                msg.Headers.Add("X-APIHEADER", "KFinkart" & "_" & "1234" & "_" & "All" & "_" & "123456" & "_" & "1234")

                ' The "Initiated" entry is written before Send, so a failed send leaves this entry
                ' followed by the failure entry from the Catch.
                Ktrack_SaveLinkLog("111", "333", "TEST", email, "", "test", "", "Initiated test mail", email, "")
                client.Send(msg)
                End Using
                ' DeliveryNotificationOptions is not set on msg, so it keeps its default None,
                ' whose numeric value 0 becomes the string "0". The variable named password holds
                ' only this value.
                password = CStr(CInt(msg.DeliveryNotificationOptions))
                ' Both branches return "SUCCESS1"; the only difference is which log message is
                ' written.
                If password = "0" Then
                    Ktrack_SaveLinkLog("111", "333", "TEST", email, "", "test", "", "sent test mail", email, "")
                    Dim dtresult As DataTable = New DataTable

                    dtresult.Columns.Add("Error_Code")
                    dtresult.Columns.Add("Error_Message")
                    dtresult.Columns.Add("EncryptionFlag")

                    Dim dr As DataRow = dtresult.NewRow
                    dr.Item("Error_Code") = "0"
                    dr.Item("Error_Message") = "Success"
                    dr.Item("EncryptionFlag") = "Y"

                    dtresult.Rows.Add(dr)
                    dsresult.Tables.Add(dtresult)

                    If dsresult.Tables.Count > 1 Then
                        dsresult.Tables(0).TableName = "Dtinformation"
                        dsresult.Tables(1).TableName = "DtData"
                    Else
                        dsresult.Tables(0).TableName = "Dtinformation"
                    End If
                    Return "SUCCESS1"
                Else
                    Ktrack_SaveLinkLog("111", "333", "TEST", email, "", "test", "", "Failed test mail", email, "")
                    Return "SUCCESS1"

                End If

            Finally
                If Not msg Is Nothing Then msg.Dispose()
            End Try

        Catch ex As Exception
            ' The error is logged twice: once to the general log with the fixed "100123" marker,
            ' and once through Ktrack_SaveLinkLog with the exception message.
            WriteLog("100123" + ex.Message, ex.Source, System.DateTime.Now.ToString, "", email + ",100123")
            Ktrack_SaveLinkLog("111", "333", "TEST", email, "", "test", "", "Failed test mail due to error: " + ex.Message.ToString, email, "")
            Return "FAIL"
        End Try
    End Function

    ''' <summary>
    ''' Returns investor details for a fund and account number, reading its connection from the same
    ''' setting as TrxnRatingSave and KtrackRedLmtSave.
    ''' </summary>
    Public Function investordetails(ByVal ReqNo As String, ByVal fund As String, ByVal acno As String) As DataSet
        Dim bencr As EncodingDecoding
        Dim ds, dsError As DataSet
        Dim objCommand As New System.Data.SqlClient.SqlCommand
        Dim objConnection As SqlConnection
        Dim dataAdapter As SqlDataAdapter
        Dim queryString, str As String
        Try
            bencr = New EncodingDecoding
            ds = New DataSet
            str = ConfigurationManager.AppSettings("KARVYMFS").ToString
            objConnection = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            dataAdapter = New SqlDataAdapter("Ktrack_Invdetailsbyfolio", objConnection)
            dataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            dataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            ' acno allows up to 250 characters against fund's 10, and values longer than either
            ' limit are cut when sent.
            dataAdapter.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 250).Value = acno
            dataAdapter.SelectCommand.CommandTimeout = 1000
            dataAdapter.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            queryString = "Fund=" + fund & "&" & "Acno=" + acno
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "Ktrack_Invdetailsbyfolio", queryString)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Lists objection records for a fund between a from date and a to date, filtered by branch and
    ''' investor status. Like GetFolioDetailsByFund, it reads from the database named by the "KBOLT"
    ''' setting.
    ''' </summary>
    Public Function Objection_Ktrackgo(ByVal ReqNo As String, ByVal fund As String, ByVal trdate As String, ByVal todate As String, ByVal branch As String,
                                       ByVal invStatus As String) As DataSet
        Dim bencr As EncodingDecoding
        Dim ds, dsError As DataSet
        Dim objCommand As New System.Data.SqlClient.SqlCommand
        Dim objConnection As SqlConnection
        Dim dataAdapter As SqlDataAdapter
        Dim queryString, str As String
        Try
            bencr = New EncodingDecoding
            ds = New DataSet
            str = ConfigurationManager.AppSettings("KBOLT").ToString
            objConnection = New SqlConnection(TamperProofStringDecode(str, "KBCONSTR"))
            dataAdapter = New SqlDataAdapter("KTRACKGO_GetDTRObjection_NEWVER", objConnection)
            dataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure
            dataAdapter.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            dataAdapter.SelectCommand.Parameters.Add("@trdate ", SqlDbType.VarChar).Value = trdate
            ' Both dates are sent as unchecked text with no size, so any date conversion happens
            ' inside the procedure.
            dataAdapter.SelectCommand.Parameters.Add("@todt", SqlDbType.VarChar).Value = todate
            dataAdapter.SelectCommand.Parameters.Add("@UserBranch", SqlDbType.VarChar, 100).Value = branch
            dataAdapter.SelectCommand.Parameters.Add("@InvStatus", SqlDbType.VarChar, 20).Value = invStatus
            dataAdapter.SelectCommand.CommandTimeout = 1000
            dataAdapter.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            queryString = "Fund=" + fund & "&" & "Trdata=" + trdate & "&" & "Todate=" + todate & "&" & "Branch=" + branch & "&" & "InvStatus=" + invStatus
            ' This log entry is labelled with the method name, whereas the other methods use the
            ' procedure name.
            WriteLog_WithRef(ReqNo, ex.Message.ToString, ex.Source, System.DateTime.Now.ToString, "Objection_Ktrackgo", queryString)
            Return GetErrorcode(100, ReqNo + "Error occured while processing the Request")
        End Try
    End Function

End Class
