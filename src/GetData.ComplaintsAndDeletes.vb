' Each method here calls one SQL Server stored procedure through a SqlDataAdapter and fills a
' DataSet. It then names the first result table Dtinformation and any second one DtData, so
' callers can read them by name. The connection string comes from an appSettings key, passed with
' KBCONSTR through TamperProofStringDecode. Any exception, including a missing setting or a
' procedure that returns no table, is caught and logged with the request's values. In that case
' the caller gets the DataSet built by GetErrorcode or GetErrorcode_refno instead.
' SaveKtrackcomplaint is the only method that calls another method of this file: once the save
' yields a reference number, it hands the complaint to Trigger_EmailKtrackComplaint for mailing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net
Imports System.Text
Imports System.Web.HttpUtility
Imports System.Web
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Data.OleDb
Imports System.Web.Configuration
Imports System.Net.Mail
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Xml.Linq


Partial Public Class GetData

    ''' <summary>
    ''' Saves a complaint through Ktrack_Savecomplaint on the KARVYMFS connection, then mails it
    ''' when the save produced a reference number. Reqno is not sent to the procedure; it is used
    ''' only to tag the error log and the error result.
    ''' </summary>
    Public Function SaveKtrackcomplaint(ByVal Reqno As String, ByVal Fund As String, ByVal Name As String, ByVal Folio As String, ByVal Email As String, ByVal Mobile As String, ByVal Content As String, ByVal pan As String, ByVal qrytype As String) As DataSet
        Try
            Dim dt As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strconn As String
            strconn = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            ' The raw setting is not used directly; the connection string is whatever
            ' TamperProofStringDecode returns for it with the KBCONSTR key.
            Dim con As New SqlClient.SqlConnection(TamperProofStringDecode(strconn, "KBCONSTR"))
            Dim da As New SqlClient.SqlDataAdapter("Ktrack_Savecomplaint", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 10).Value = Fund
            da.SelectCommand.Parameters.Add("@Name", SqlDbType.VarChar, 100).Value = Name
            da.SelectCommand.Parameters.Add("@Folio ", SqlDbType.VarChar, 15).Value = Folio
            da.SelectCommand.Parameters.Add("@Email ", SqlDbType.VarChar, 150).Value = Email
            da.SelectCommand.Parameters.Add("@Mobile", SqlDbType.VarChar, 12).Value = Mobile
            da.SelectCommand.Parameters.Add("@MailContent ", SqlDbType.VarChar).Value = Content
            da.SelectCommand.Parameters.Add("@pan ", SqlDbType.VarChar, 10).Value = pan
            da.SelectCommand.Parameters.Add("@query_type ", SqlDbType.VarChar).Value = qrytype
            ' The timeout is 1000 seconds here, against 600 in the other methods of this file.
            da.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection itself and closes it again, so no explicit Open or
            ' Close is needed.
            da.Fill(dt)
            ' Two or more tables mean the procedure returned both a status table and a data table.
            ' Only in that case is a reference number looked for.
            If dt.Tables.Count > 1 Then
                dt.Tables(0).TableName = "Dtinformation"
                dt.Tables(1).TableName = "DtData"
                ' The mail goes out only when the first row of the second table has a non-empty
                ' REFNO. If that table has no rows, Rows(0) throws, and the caller gets the error
                ' result even though the procedure has already run.
                If dt.Tables(1).Rows(0).Item("REFNO").ToString <> "" And dt.Tables(1).Rows(0).Item("REFNO").ToString <> Nothing Then
                    ' The result of the mail call is discarded, so a mail failure does not change
                    ' the DataSet returned to the caller.
                    Trigger_EmailKtrackComplaint(Email, Name, Mobile, Content)
                End If
            Else
                ' With a single table only Dtinformation exists. A procedure that returns no
                ' tables makes Tables(0) throw, which ends in the catch block.
                dt.Tables(0).TableName = "Dtinformation"
            End If
            Return dt
        Catch ex As Exception
            ' The parameter values are flattened into one string for the log, with each value
            ' written after its parameter name.
            Dim pramstr As String = "@Fund=" + Fund + "@Name= " + Name + "@Folio=" + Folio + "@Name= " + Name + "@Email=" + Email + "@Mobile= " + Mobile + "@MailContent= " + Content + "@pan=" + pan + "@query_type=" + qrytype
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "Ktrack_Savecomplaint ", pramstr)
            ' The error result carries the caller's Reqno, so the failure can be matched to the
            ' log entry written just above.
            Return GetErrorcode_refno(100, "Error occured while processing the Request ", Reqno)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Sends the complaint text as an HTML mail to the configured mailbox, with the complainant as
    ''' sender. It returns the DataSet from fnCheckEmail, or GetErrorcode's DataSet if anything
    ''' throws.
    ''' </summary>
    Public Function Trigger_EmailKtrackComplaint(ByVal Email As String, ByVal name As String, ByVal Mobile As String, ByVal mailcontent As String)
        Try
            Dim Ds As New DataSet
            Dim msgMail As New MailMessage
            Using (msgMail)
                Dim resStr As String = Nothing
                ' The address may arrive URL-encoded. It is decoded before it is looked up, used
                ' as the From address and put into the subject and header.
                Email = HttpUtility.UrlDecode(Email)
                ' The lookup runs before any mail is built, and its DataSet becomes the return
                ' value.
                Ds = fnCheckEmail(Email)
                ' The Using blocks dispose the SMTP client and the message even when Send throws.
                Using MailServer As SmtpClient = New SmtpClient
                MailServer.Host = ConfigurationManager.AppSettings("Server").ToString()
                ' Host, credentials and port all come from appSettings. A missing key makes
                ' ToString throw, and a non-numeric port makes Convert.ToInt32 throw; both go to
                ' the catch block.
                MailServer.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                MailServer.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString)
                MailServer.EnableSsl = True
                ' A malformed decoded address makes the MailAddress constructor throw before
                ' anything is sent.
                msgMail.From = New MailAddress(Email)
                msgMail.To.Add(New MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString))
                msgMail.Subject = "LanroDexKart Complaint - " + Email

                Dim strMsg As New StringBuilder
                ' The body is HTML, so the user-supplied content, name and mobile are HTML-encoded
                ' to keep them as text rather than markup.
                strMsg.Append(HttpUtility.HtmlEncode(mailcontent))
                strMsg.Append("<br/><br/>")
                strMsg.Append("Regards,<br/>")
                strMsg.Append(HttpUtility.HtmlEncode(name) + "<br/>")
                strMsg.Append(HttpUtility.HtmlEncode(Mobile) + "<br/>")
                msgMail.IsBodyHtml = True
                msgMail.Body = strMsg.ToString
                ' The custom header embeds the mobile number twice and the decoded email, joined
                ' by underscores and a fixed middle part.
                msgMail.Headers.Add("X-APIHEADER", "KFinkart_" & Mobile & "_All_123456_" & Mobile & "_" & Email)
                MailServer.Send(msgMail)
                ' DeliveryNotificationOptions is turned into a string and compared with "0". Both
                ' branches return the same DataSet; only the "0" branch renames its tables first.
                resStr = msgMail.DeliveryNotificationOptions
                If resStr = "0" Then
                    If Ds.Tables.Count > 1 Then
                        Ds.Tables(0).TableName = "Dtinformation"
                        Ds.Tables(1).TableName = "DtData"
                    Else
                        Ds.Tables(0).TableName = "Dtinformation"
                    End If
                    Return Ds
                Else
                    Return Ds
                End If
                End Using
            End Using
        Catch ex As Exception
            ' The log gets the email and name joined by a comma, and the exception message is
            ' passed on into the error result.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "", Email + "," + name)
            Return GetErrorcode(100, ex.Message.ToString)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Calls ktrack_BankDetails_delete_V17 on the KBOLT connection to remove one bank record,
    ''' identified by PAN, serial number and custom fund.
    ''' </summary>
    Public Function Delete_BankDetails(ByVal Pan As String, ByVal Slno As String, ByVal customfund As String) As DataSet
        Try
            Dim dts As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strcon As String
            strcon = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(strcon, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("ktrack_BankDetails_delete_V17", con)
            ad.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            ' Slno arrives as a string but is bound as Int. The conversion happens when Fill runs,
            ' so a non-numeric value throws there and returns the generic error.
            ad.SelectCommand.Parameters.Add("@slno", SqlDbType.Int, 15).Value = Slno
            ad.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ' CommandType only has to be set before Fill, so setting it after the parameters
            ' works.
            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.CommandTimeout = 600
            ad.Fill(dts)
            If dts.Tables.Count > 1 Then

                dts.Tables(0).TableName = "Dtinformation"
                dts.Tables(1).TableName = "DtData"
            Else
                dts.Tables(0).TableName = "Dtinformation"
            End If
            Return dts
        Catch ex As Exception
            ' Pan and Slno are joined with no separator in the log, so the boundary between the
            ' two values is not marked.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Reguser", Pan + Slno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as Delete_BankDetails, but calls ktrack_NomineeDetails_delete_V17. Here Slno is
    ''' bound as VarChar(10), so it is not converted to a number.
    ''' </summary>
    Function Delete_NomineeDetails(ByVal Pan As String, ByVal Slno As String, ByVal Customfund As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strcon As String
            strcon = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim scon As New SqlConnection(TamperProofStringDecode(strcon, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("ktrack_NomineeDetails_delete_V17", scon)
            ad.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            ad.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 10).Value = Slno
            ad.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = Customfund
            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.CommandTimeout = 600
            ad.Fill(Ds)
            If Ds.Tables.Count > 1 Then

                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Reguser", Pan + Slno)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Lists folios eligible for SIP cancellation for a PAN, transaction type and
    ''' investor/distributor flag. It uses the connection whose appSettings key is the fund code
    ''' itself.
    ''' </summary>
    Function fn_GetFoliosForSIPCancelation(ByVal Reqno As String, ByVal Fund As String, ByVal Pan As String, ByVal Trtype As String, ByVal invdistflag As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strcon As String
            ' The fund code, after trimming, is the setting key. An unknown fund returns Nothing,
            ' so ToString throws and the generic error comes back.
            strcon = System.Configuration.ConfigurationManager.AppSettings(Trim(Fund)).ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(strcon, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("ktrack_getfoliosforsipcancilation", con)
            ' The same trimmed fund code is sent as @fund, so the connection and the parameter
            ' always refer to one fund.
            ad.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = Fund.Trim()
            ad.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            ad.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 10).Value = Trtype
            ' The flag is bound as VarChar(1), so a longer value is cut to its first character
            ' when sent.
            ad.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 1).Value = invdistflag
            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.CommandTimeout = 600
            ad.Fill(Ds)
            If Ds.Tables.Count > 1 Then

                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim Pramstr As String = "@fund=" + Fund + ",@pan=" + Pan + ",@trtype=" + Trtype + ",@InvDistFlag=" + invdistflag
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_getfoliosforsipcancilation ", Pramstr)
            ' Unlike SaveKtrackcomplaint, the request number is put in front of the message text
            ' rather than passed as its own argument.
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Fetches the status report for one mobile number from ktrack_KOTMstatusreportmobilewise on
    ''' KBOLT. Only the mobile number is sent; Fund is neither used for the connection nor sent.
    ''' </summary>
    Function fn_KOTMSTATUSByMobile(ByVal Reqno As String, ByVal Fund As String, ByVal Mobile As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strConn As String
            strConn = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim con As New SqlConnection(TamperProofStringDecode(strConn, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("ktrack_KOTMstatusreportmobilewise", con)
            ad.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 15).Value = Mobile
            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.CommandTimeout = 600
            ad.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim strParam As String = "@Mobile=" + Mobile
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_KOTMstatusreportmobilewise ", strParam)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs ktrack_dividend on KARVYMFS for a user id, PAN and custom fund. Fund appears only in
    ''' the error log, not in the query.
    ''' </summary>
    Public Function fn_Dividend(ByVal Reqno As String, ByVal Fund As String, ByVal UID As String, ByVal PAN As String, ByVal Customfund As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strcon As String
            strcon = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim con As New SqlClient.SqlConnection(TamperProofStringDecode(strcon, "KBCONSTR"))
            Dim da As New SqlClient.SqlDataAdapter("ktrack_dividend", con)
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = UID
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 25).Value = PAN
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = Customfund
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            da.Fill(Ds)


            If Ds.Tables.Count > 1 Then

                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim strParam As String = "@Fund=" + Fund + ",@uid=" + UID + ",@pan=" + PAN
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_dividend ", strParam)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Returns distributor details for a PAN on the KARVYMFS connection. The procedure is chosen by
    ''' the investor/distributor flag.
    ''' </summary>
    Function GetDistributorDetailsbyPAN(ByVal Reqno As String, ByVal Fund As String, ByVal UID As String, ByVal Loginmode As String, ByVal PAN As String, ByVal customfund As String, ByVal invdistflag As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strConn As String
            strConn = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim scon As New SqlConnection(TamperProofStringDecode(strConn, "KBCONSTR"))
            Dim ad As SqlDataAdapter
            ' The flag is compared upper-cased, so "g" and "G" both select the _kboltgo procedure;
            ' any other value selects the standard one. A Nothing flag throws here and yields the
            ' generic error.
            If invdistflag.ToUpper() = "G" Then
                ad = New SqlDataAdapter("ktrack_getbrockerdetbypan_kboltgo", scon)
            Else
                ad = New SqlDataAdapter("ktrack_getbrockerdetbypan", scon)
            End If
            ' Both procedures get the same four parameters, so the choice above changes only which
            ' procedure runs.
            ad.SelectCommand.Parameters.Add("@i_UserId", SqlDbType.VarChar, 100).Value = UID
            ad.SelectCommand.Parameters.Add("@i_LoginMode", SqlDbType.VarChar, 300).Value = Loginmode
            ad.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 20).Value = PAN
            ad.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.CommandTimeout = 600
            ad.Fill(Ds)
            If Ds.Tables.Count > 1 Then


                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim strParam As String = "@i_UserId=" + UID + ",@i_LoginMode=" + Loginmode + ",@pan=" + PAN + ",@InvdistFlag=" + invdistflag
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_getbrockerdetbypan", strParam)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Records a statement request on the MFDwebTest connection through
    ''' mfstrack_InsertSOArequest_smartService, with fifteen request values.
    ''' </summary>
    Function InsertSOARequestByValues(ByVal Reqno As String, ByVal Fund As String, ByVal EmailID As String, ByVal Folio As String, ByVal Pan As String, ByVal Soapwd As String, ByVal Soaflag As String, ByVal Broker As String, ByVal Brokermail As String, ByVal Userid As String, ByVal Loginflag As String, ByVal Password As String, ByVal Source As String, ByVal Device As String, ByVal reqip As String, ByVal reqBy As String, ByVal remarks As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strConn As String
            strConn = System.Configuration.ConfigurationManager.AppSettings("MFDwebTest").ToString()
            Dim scon As New SqlConnection(TamperProofStringDecode(strConn, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("mfstrack_InsertSOArequest_smartService", scon)
            ad.SelectCommand.Parameters.Add("@i_Emailid", SqlDbType.VarChar, 120).Value = EmailID
            ' Folio is bound as BigInt, so a folio that is not a whole number throws when Fill
            ' converts it.
            ad.SelectCommand.Parameters.Add("@i_folio", SqlDbType.BigInt, 20).Value = Folio
            ad.SelectCommand.Parameters.Add("@i_pan", SqlDbType.VarChar, 20).Value = Pan
            ad.SelectCommand.Parameters.Add("@i_soapwd", SqlDbType.VarChar, 50).Value = Soapwd
            ad.SelectCommand.Parameters.Add("@i_soaflag", SqlDbType.VarChar, 50).Value = Soaflag
            ad.SelectCommand.Parameters.Add("@i_broker", SqlDbType.VarChar, 50).Value = Broker
            ad.SelectCommand.Parameters.Add("@i_brokermail", SqlDbType.VarChar, 50).Value = Brokermail
            ad.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 50).Value = Userid
            ad.SelectCommand.Parameters.Add("@i_LogInFlag", SqlDbType.VarChar, 50).Value = Loginflag
            ' Most text parameters are capped at 50 characters, so longer values are truncated
            ' when sent.
            ad.SelectCommand.Parameters.Add("@Password", SqlDbType.VarChar, 50).Value = Password
            ad.SelectCommand.Parameters.Add("@source", SqlDbType.VarChar, 50).Value = Source
            ad.SelectCommand.Parameters.Add("@device", SqlDbType.VarChar, 50).Value = Device
            ad.SelectCommand.Parameters.Add("@reqip", SqlDbType.VarChar, 50).Value = reqip
            ad.SelectCommand.Parameters.Add("@reqBy", SqlDbType.VarChar, 50).Value = reqBy
            ad.SelectCommand.Parameters.Add("@remarks", SqlDbType.VarChar, 50).Value = remarks

            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.CommandTimeout = 600
            ad.Fill(Ds)
            If Ds.Tables.Count > 1 Then

                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' The statement password and the login password are written to the log as asterisks.
            ' All other values appear as they were received.
            Dim strParam As String = "@i_Emailid=" + EmailID + ",@i_folio=" + Folio + ",@i_pan=" + Pan + ",@i_soapwd=" + "****" + ",@i_soaflag=" + Soaflag + ",@i_broker=" + Broker + ",@i_brokermail=" + Brokermail + ",@i_Userid=" + Userid + ",@i_LogInFlag=" + Loginflag + ",@Password=" + "****" + ",@source=" + Source + ",@device=" + Device + ",@reqip=" + reqip + ",@reqBy=" + reqBy + ",@remarks=" + remarks
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "mfstrack_InsertSOArequest_smartService ", strParam)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Registers a distributor sign-up through ktrack_dist_signup on KARVYMFS, using the ARN, user
    ''' id and an OTP message.
    ''' </summary>
    Function fn_DistributorSignup(ByVal Reqno As String, ByVal Fund As String, ByVal ARNNo As String, ByVal Uid As String, ByVal otpMsg As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim strcon As String
            strcon = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            Dim con As New SqlClient.SqlConnection(TamperProofStringDecode(strcon, "KBCONSTR"))
            Dim da As New SqlClient.SqlDataAdapter("ktrack_dist_signup", con)
            da.SelectCommand.Parameters.Add("@arn", SqlDbType.VarChar, 20).Value = ARNNo
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 20).Value = Uid
            ' No length is given for the OTP message, unlike the ARN and user id, which are
            ' declared with a length of 20.
            da.SelectCommand.Parameters.Add("@otp_msg", SqlDbType.VarChar).Value = otpMsg
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.CommandTimeout = 600
            da.Fill(Ds)
            If Ds.Tables.Count > 1 Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim strParam As String = "@arn=" + ARNNo + ",@uid=" + Uid + ",@otp_msg=" + otpMsg
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString(), "ktrack_dist_signup ", strParam)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function
End Class
