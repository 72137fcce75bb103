Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Text
Imports System.Configuration
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Web.HttpContext
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Partial Public Class GetData
    ''' <summary>
    ''' Runs the primary PAN check procedure and labels its result. When the procedure returns two
    ''' or more tables, a success row is appended to the first table and the tables are renamed
    ''' Dtinformation and Dtdata. When it returns one table, an error row is appended instead. Fund
    ''' is not sent to the database and appears only in the log line. Any exception, including a
    ''' missing setting or a failed Fill, is logged and turned into the GetErrorcode(100) dataset.
    ''' </summary>
    Public Function Primarypancheck(ByVal Fund As String, ByVal PAN As String, ByVal UserId As String, ByVal customfund As String, ByVal ModuleName As String) As DataSet
        Try
            ' The ignore flag is "Y" when ModuleName is KARVYMFS in any letter case, or, for any
            ' other module, when customfund is exactly "176"; otherwise it stays an empty string.
            ' For example, ("karvymfs", "12") gives "Y", ("TRUST", "176") gives "Y" and ("TRUST",
            ' "12") gives "". A Nothing ModuleName makes ToUpper throw, and the method returns the
            ' error dataset.
            Dim strIgnore As String = ""
            If ModuleName.ToUpper = "KARVYMFS" Then
                strIgnore = "Y"
            Else
                If customfund = "176" Then
                    strIgnore = "Y"
                End If
            End If
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            ' The connection string is stored encoded in the KARVYMFS app setting and must pass
            ' through TamperProofStringDecode with the KBCONSTR key before SqlConnection can use
            ' it. A missing setting makes ToString throw, which lands in the Catch.
            Dim strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))
            ' The adapter opens and closes the still-closed connection itself around Fill, so no
            ' explicit Open or Close is needed.
            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("ktrack_primarypancheck_V17", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Each VarChar parameter has a fixed size. The one-character @Ignoreflag holds either
            ' "Y" or the empty string.
            da_Insert.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 50).Value = PAN
            da_Insert.SelectCommand.Parameters.Add("@userid", SqlDbType.VarChar, 50).Value = UserId
            da_Insert.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da_Insert.SelectCommand.Parameters.Add("@Ignoreflag", SqlDbType.VarChar, 1).Value = strIgnore
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds before
            ' Fill throws.
            da_Insert.SelectCommand.CommandTimeout = 1000
            ' Fill adds one DataTable per result set returned by the procedure, in order.
            da_Insert.Fill(ds_Insert)
            ' Two or more result sets means the check produced data: the first set carries status
            ' information and the second carries the data rows.
            If ds_Insert.Tables.Count > 1 Then

                ' Rows.Add fills columns by position, so the first table must have its code column
                ' first and its message column second. If the table has fewer than two columns,
                ' Rows.Add throws and the Catch returns the error dataset.
                ds_Insert.Tables(0).Rows.Add("0", "Success")
                ds_Insert.Tables(1).TableName = "Dtdata"
                ds_Insert.Tables(0).TableName = "Dtinformation"
            Else
                ' With a single table, the error row is appended at the end, but Error_Code is
                ' then forced to "1" on the first row. That first row is the appended one only
                ' when the procedure returned an empty table. If the procedure returns no table at
                ' all, Tables(0) throws and the Catch handles it.
                ds_Insert.Tables(0).Rows.Add("1", "Error")
                ds_Insert.Tables(0).Rows(0).Item("Error_Code") = "1"
            End If

            Return ds_Insert
        Catch ex As Exception
            ' The log entry carries the procedure name and the comma-joined inputs, so a failing
            ' call can be replayed from the log.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_primarypancheck_V17", Fund & "," & PAN & "," & UserId & "," & customfund)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Looks up folios for a PAN through the KARVYMFS connection. Only the PAN is sent to the
    ''' procedure. The result sets come back unrenamed, with the adapter's default names (Table,
    ''' Table1, ...). Fund is used only in the error log.
    ''' </summary>
    Public Function FN_CheckFoliobyPAN(ByVal Fund As String, ByVal PAN As String) As DataSet

        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))
            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("ktrack_checkfoliowithpan_V17", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 50).Value = PAN
            da_Insert.SelectCommand.CommandTimeout = 1000
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            ' This log line carries the primary PAN check procedure name rather than this method's
            ' procedure, so log entries from both methods share that tag.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_primarypancheck_V17", Fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    Public Function FN_addnominee(ByVal Fund As String, ByVal PAN As String, ByVal CustomFund As String) As DataSet

        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))
            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("ktrack_NomAdd", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 15).Value = PAN
            da_Insert.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund
            da_Insert.SelectCommand.CommandTimeout = 1000
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_NomAdd", Fund & "," & PAN & "," & CustomFund)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs the PAN check over the KBOLT connection. Unlike its sibling methods, it sends Fund as a
    ''' parameter, along with an account number.
    ''' </summary>
    Public Function fn_pancheckKotm(ByVal Fund As String, ByVal PAN As String, ByVal acno As String) As DataSet
        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))
            ' An empty account number becomes "0" through VB's implicit Integer-to-String
            ' conversion. In VB, a Nothing string compares equal to "", so Nothing also becomes
            ' "0". For example, acno "" becomes "0", while "1234" is sent unchanged.
            If acno = "" Then
                acno = 0
            End If
            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("ktrack_pancheckKotm_V17", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 20).Value = PAN
            da_Insert.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund
            da_Insert.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 20).Value = acno
            da_Insert.SelectCommand.CommandTimeout = 1000
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "ktrack_pancheckKotm_V17", Fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    Public Function GetPrimaryPanData(ByVal pan As String) As DataSet
        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConkarvy As String = ""
            strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))
            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("ktrack_getprimarypan_v17", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 150).Value = pan
            da_Insert.SelectCommand.CommandTimeout = 600
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "GetPrimaryPanData", pan)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Stores a token against a user id through the KBOLT connection and returns whatever the
    ''' procedure selects. On failure, only the user id is written to the log, so the token never
    ''' reaches the log file.
    ''' </summary>
    Public Function GettokenUpdate(ByVal userid As String, ByVal token As String) As DataSet
        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConkarvy As String = ""

            strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))


            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("ktrack_update_token", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 150).Value = userid
            da_Insert.SelectCommand.Parameters.Add("@token", SqlDbType.VarChar, 150).Value = token
            da_Insert.SelectCommand.CommandTimeout = 600
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "GettokenUpdate", userid)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Confirms a purchase by application number, bank reference and UPI order id over the KBOLT
    ''' connection. The fund argument is not sent to the procedure.
    ''' </summary>
    Public Function fn_AddPurConfirmKotm(ByVal fund As String, ByVal appno As String, ByVal bankrefno As String, ByVal UpiOrderid As String) As DataSet
        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConkarvy As String = ""

            strConkarvy = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con_prisavo As New SqlConnection(GetData.TamperProofStringDecode(strConkarvy, "KBCONSTR"))


            Dim da_Insert As New System.Data.SqlClient.SqlDataAdapter("KTrack_AddPurConfirm_KOTM_v17", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@i_Appno", SqlDbType.VarChar, 20).Value = appno
            da_Insert.SelectCommand.Parameters.Add("@bank_refno", SqlDbType.VarChar, 100).Value = bankrefno
            da_Insert.SelectCommand.Parameters.Add("@upi_orderid", SqlDbType.VarChar, 100).Value = UpiOrderid
            da_Insert.SelectCommand.CommandTimeout = 600
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "KTrack_AddPurConfirm_KOTM_v17", appno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Reads the email registered for a folio and PAN from the KARVYMFS database. The parameters
    ''' are sized 5 for the fund and 12 each for the folio and PAN.
    ''' </summary>
    Public Function fn_getEmailbyFolio(ByVal Fund As String, ByVal Folio As String, ByVal pan As String) As DataSet
        Try
            Dim objEnc As New EncodingDecoding
            Dim ds_Insert As New DataSet
            Dim Cmd_Insert As New System.Data.SqlClient.SqlCommand
            Dim strConPrisavo As String = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con_prisavo As New SqlConnection(TamperProofStringDecode(strConPrisavo, "KBCONSTR"))
            Dim da_Insert As New SqlDataAdapter("KTrack_get_email_v17", con_prisavo)
            da_Insert.SelectCommand.CommandType = CommandType.StoredProcedure
            da_Insert.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 5).Value = Fund
            da_Insert.SelectCommand.Parameters.Add("@Folio", SqlDbType.VarChar, 12).Value = Folio
            da_Insert.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 12).Value = pan
            da_Insert.SelectCommand.CommandTimeout = 1000
            da_Insert.Fill(ds_Insert)
            Return ds_Insert
        Catch ex As Exception
            ' Fund and Folio are joined with no separator in the log. For example, fund "117" with
            ' folio "1234" is logged as "1171234".
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "KTrack_get_email_v17", Fund & Folio)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Emails an OTP as HTML. When trtype is "S", the address's encryption flag from fnCheckEmail
    ''' first decides whether to send at all; otherwise the mail is always attempted. Sender
    ''' address, subject, body and signature are then chosen from modulename, customfund and
    ''' Distflag. After a send that does not throw, a one-row success table is appended to the
    ''' returned dataset.
    ''' </summary>
    Public Function fnEmailOTP_byfolio(ByVal email As String, ByVal otp As String, Optional ByVal trtype As String = "", Optional ByVal transType_OTP As String = "", Optional ByVal modulename As String = "", Optional ByVal customfund As String = "", Optional ByVal Distflag As String = "", Optional ByVal folio As String = "") As DataSet
        Try
            Dim EncDec As String = "Y"
            Dim ds_info As New DataSet
            Dim objEnc As New EncodingDecoding
            Dim fromEmailId As String = ConfigurationManager.AppSettings("fromEmailid_MiraeditSMS").ToString()
            Dim Mail As New MailMessage()
            Try
                Dim strStatus As String = Nothing
                ' The address may arrive URL-encoded, so "%40" is turned back into "@" before it
                ' is used as a recipient.
                email = HttpUtility.UrlDecode(email)
                ' The custom fund description is used only in the subject and signature of the
                ' custom-fund modules.
                Dim strTitle As String = GetCustomFundDesc(customfund)
                ' For "S" transactions, ds_info keeps fnCheckEmail's tables, so the success table
                ' added later becomes its second table. If fnCheckEmail returns no rows, Rows(0)
                ' throws and the Catch returns the error dataset.
                If trtype.ToUpper() = "S" Then
                    ds_info = fnCheckEmail(email)
                    EncDec = ds_info.Tables(0).Rows(0).Item("EncryptionFlag")
                End If

                ' When the flag is anything but "Y", no mail is sent, and the dataset from
                ' fnCheckEmail is returned as it is.
                If EncDec = "Y" Then
                    ' The Using block disposes the SMTP client once the send and the building of
                    ' the result are done, including when the method returns early from inside the
                    ' block.
                    Using smtpServer As New SmtpClient()
                    smtpServer.Host = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
                    smtpServer.Credentials = New Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString(), System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString())
                    smtpServer.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString())
                    smtpServer.EnableSsl = True
                    ' The first matching branch sets the sender. Module names are compared
                    ' case-insensitively, but the empty-module test is exact. The three
                    ' custom-fund modules need a non-empty customfund. For example, "DORVIMEX"
                    ' with customfund "" matches no branch, so From stays unset and Send throws
                    ' into the outer Catch.
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("CustomfundEmailId").ToString())
                        Mail.Subject = strTitle + " OTP"
                    ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                        Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("ElvonexEmailId").ToString())
                        Mail.Subject = strTitle + " OTP"
                    ElseIf modulename.ToUpper = "TRUST" And customfund <> "" Then
                        Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("TRUSTFrmEmailId").ToString())
                        Mail.Subject = strTitle + " OTP"
                    ElseIf modulename.ToUpper = "KARVYMFS" Then
                        Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString())
                        Mail.Subject = "KFintech MFS OTP"
                    ElseIf modulename = "" Then
                        ' With no module name, Distflag picks the sender and subject: "G" and "M"
                        ' each have their own, and any other value falls back to the default
                        ' sender.
                        If Distflag.ToUpper = "G" Then
                            Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString())
                            Mail.Subject = "KFintech KboltGo OTP"
                        ElseIf Distflag.ToUpper = "M" Then
                            Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("fromEmailid_MiraeditSMS").ToString())
                            Mail.Subject = "Taltevia DIT OTP"
                        Else
                            Mail.From = New MailAddress(System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString())
                            Mail.Subject = "KFintech LanroDexKart OTP"
                        End If
                    End If
                    ' A malformed address makes To.Add throw a FormatException, which ends in the
                    ' outer Catch.
                    Mail.To.Add(email)
                    Dim sBuilder As New StringBuilder
                    sBuilder.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                    ' The body uses a different chain from the sender chain. An empty module with
                    ' customfund "117" gets a longer letter that quotes the folio, whatever
                    ' Distflag is. Every other case gets a one-line OTP sentence.
                    If modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                        sBuilder.Append("<tr><td><span>" + "One Time Password for your transaction is " + otp + ". Please do not share this with anyone." + "</b></span></td></><tr><td><br></td></tr>")
                    ElseIf modulename = "" And customfund = "117" Then
                        sBuilder.Append("<tr><td><span>Greetings from Taltevia Asset Mutual Fund!!</span></td></tr><tr><td><br></td></tr>")
                        sBuilder.Append("<tr><td><span>This is in response to your request for One Time Password (OTP) for your folio number " + folio + " to login</span></td></tr><tr><td><br></td></tr>")
                        sBuilder.Append("<tr><td><span>OTP: " + otp + " (valid for next 15 mints.)</span></td></tr><tr><td><br></td></tr>")
                        sBuilder.Append("<tr><td><span>Should you require any other assistance or clarifications, kindly call us on 1800 000 0000 or email us at customercare@fundhouse.example and our customer care executives will be happy to help you.</span></td></tr><tr><td><br></td></tr>")
                        sBuilder.Append("<tr><td><span>Thanking you for your continued patronage.</span></td></tr><tr><td><br></td></tr>")
                    Else
                        sBuilder.Append("<tr><td><span>" + "The One Time Password (OTP) is " + otp + ".</b></span></td></tr><tr><td><br></td></tr>")
                    End If
                    sBuilder.Append("</table>")
                    sBuilder.Append("Regards,<br/>")
                    ' The signature follows a third chain. TRUST, and the custom-fund modules
                    ' called with an empty customfund, get only "Regards," with no name line.
                    If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                        sBuilder.Append(strTitle + "<br/>")
                    ElseIf modulename.ToUpper = "VELNEBEX" And customfund <> "" Then
                        sBuilder.Append(strTitle + "<br/>")
                    ElseIf modulename.ToUpper = "KARVYMFS" Then
                        sBuilder.Append("KFintech MFS Support<br/>")
                    ElseIf modulename = "" And customfund = "117" Then
                        sBuilder.Append("With Best Regards,<br/>")
                        sBuilder.Append("Team-Investor Relations<br/>")
                        sBuilder.Append("Taltevia Asset Mutual Fund")
                    ElseIf modulename = "" Then
                        sBuilder.Append("LanroDexKart Support<br/>")
                    End If
                    Mail.IsBodyHtml = True
                    Mail.Body = sBuilder.ToString()
                    ' The custom header embeds the OTP twice in a fixed pattern.
                    Mail.Headers.Add("X-APIHEADER", "KFinkart_" & otp & "_All_123456_" & otp)
                    smtpServer.Send(Mail)
                    ' DeliveryNotificationOptions is never set in this method, so it stays at its
                    ' default of None. Its conversion to String gives "0", which means the success
                    ' table is built whenever Send returned without throwing.
                    strStatus = Mail.DeliveryNotificationOptions
                    If strStatus = "0" Then
                        Dim sucss = New System.Data.DataTable()
                        sucss.Columns.Add("Error_Code")
                        sucss.Columns.Add("Error_Message")
                        sucss.Columns.Add("EncryptionFlag")
                        Dim dr_sucss As System.Data.DataRow = sucss.NewRow
                        dr_sucss("Error_Code") = "0"
                        dr_sucss("Error_Message") = "Success"
                        dr_sucss("EncryptionFlag") = "Y"
                        sucss.Rows.Add(dr_sucss)
                        ds_info.Tables.Add(sucss)
                        ' With trtype "S", the fnCheckEmail table becomes Dtinformation and the
                        ' success table becomes DtData. In all other cases, the success table is
                        ' the only table and is named Dtinformation.
                        If ds_info.Tables.Count > 1 Then
                            ds_info.Tables(0).TableName = "Dtinformation"
                            ds_info.Tables(1).TableName = "DtData"
                        Else
                            ds_info.Tables(0).TableName = "Dtinformation"
                        End If

                        Return ds_info
                    End If
                    End Using
                End If
                ' Reached only when the encryption flag was not "Y". The caller then receives
                ' fnCheckEmail's dataset with no status table added.
                Return ds_info
            Finally
                ' The inner Finally disposes the message before the outer Catch runs, so its
                ' resources are released on both success and failure.
                If Not Mail Is Nothing Then
                    Mail.Dispose()

                End If
            End Try
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "", email)
            ' Unlike the other methods, this one puts the raw exception message into the error
            ' dataset.
            Return GetErrorcode(100, ex.Message.ToString)
        Finally

        End Try
    End Function
End Class
