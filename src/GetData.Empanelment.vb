Imports System.Linq
Imports System.Xml.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Configuration
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Object
Imports System.Text
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Mail
Imports System.String
Imports System.Security.Cryptography

Partial Public Class GetData

    ''' <summary>
    ''' Passes one IFSC code to a stored procedure on the database named by the "kbolt" setting and
    ''' returns its result sets under fixed table names. Reqno is used only in the log entry and the
    ''' error reply.
    ''' </summary>
    Public Function Getktrack_enach_bank_valid(ByVal Reqno As String, ByVal i_ifsc As String) As DataSet
        Try
            Dim sqlCon As SqlConnection
            Dim sqlDap As SqlDataAdapter
            Dim enc As New EncodingDecoding
            Dim Ds As New DataSet
            Dim sqlComm As New SqlCommand
            Dim Conx As String = System.Configuration.ConfigurationManager.AppSettings("kbolt").ToString()
            sqlCon = New SqlConnection(TamperProofStringDecode(Conx, "KBCONSTR"))
            sqlDap = New SqlDataAdapter("ktrack_enach_bank_valid", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            ' An IFSC longer than 50 characters is cut to 50 before it is sent.
            sqlDap.SelectCommand.Parameters.Add("@ifsc", SqlDbType.VarChar, 50).Value = i_ifsc
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            ' With one result set, that set becomes Dtinformation. With two, the second becomes
            ' DtData. A third would keep the adapter's default name "Table2". If the procedure
            ' returns no result set, Tables is empty, Tables(0) throws, and the Catch returns the
            ' error reply.
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' Only the IFSC goes into the log text, next to Reqno.
            Dim str As String = "i_ifsc=" + i_ifsc
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString, "ktrack_enach_bank_valid", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Fetches the name for one agent code from the database named by the "117" setting. The result
    ''' sets are named the same way as in the other lookups here.
    ''' </summary>
    Public Function Ktrack_GetAgentName_Taltevia(ByVal Reqno As String, ByVal AgentCode As String) As DataSet
        Try
            Dim sqlCon As SqlConnection
            Dim sqlDap As SqlDataAdapter
            Dim enc As New EncodingDecoding
            Dim Ds As New DataSet
            Dim sqlComm As New SqlCommand
            Dim Conx As String = System.Configuration.ConfigurationManager.AppSettings("117").ToString()
            sqlCon = New SqlConnection(TamperProofStringDecode(Conx, "KBCONSTR"))
            sqlDap = New SqlDataAdapter("WB99_TALTEVIA_GetAgentName", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Agent codes beyond 16 characters are truncated to 16.
            sqlDap.SelectCommand.Parameters.Add("@i_AgentCd", SqlDbType.VarChar, 16).Value = AgentCode
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim str As String = "AgentCode=" + AgentCode
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString, "Ktrack_GetAgentName_Taltevia", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs the EUIN check procedure with fund, broker, sub-broker, EUIN and transaction date, all
    ''' as text. Trdt is not parsed here, so its format must be one the procedure accepts.
    ''' </summary>
    Public Function Ktrack_EUINValidation_Taltevia(ByVal Reqno As String, ByVal Fund As String, ByVal Brocode As String, ByVal SubbroCode As String, ByVal Euin As String, ByVal Trdt As String, ByVal Outflag As String, ByVal Allowflag As String) As DataSet
        Try
            Dim sqlCon As SqlConnection
            Dim sqlDap As SqlDataAdapter
            Dim enc As New EncodingDecoding
            Dim Ds As New DataSet
            Dim sqlComm As New SqlCommand
            Dim conx As String
            ' AppSettings keys are matched without regard to case, so "KBOLT" reads the same entry
            ' as "kbolt" above.
            conx = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            sqlCon = New SqlConnection(TamperProofStringDecode(conx, "KBCONSTR"))
            sqlDap = New SqlDataAdapter("KBOLT_EUINValidation", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDap.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 10).Value = Fund
            sqlDap.SelectCommand.Parameters.Add("@BrokerCode", SqlDbType.VarChar, 16).Value = Brocode
            sqlDap.SelectCommand.Parameters.Add("@SubBrokerCode", SqlDbType.VarChar, 16).Value = SubbroCode
            sqlDap.SelectCommand.Parameters.Add("@Euin", SqlDbType.VarChar, 16).Value = Euin
            sqlDap.SelectCommand.Parameters.Add("@Trdt", SqlDbType.VarChar, 20).Value = Trdt
            sqlDap.SelectCommand.Parameters.Add("@OutputFlag", SqlDbType.VarChar, 2).Value = "Y"
            sqlDap.SelectCommand.Parameters.Add("@AllowFlag", SqlDbType.VarChar, 16).Value = Allowflag
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            ' The log text is one run of labels and values. For example, Fund "F1" and broker "B2"
            ' start it as "Fund=F1BrokerCodeB2SubBrokerCode". A Nothing argument joins as an empty
            ' string.
            Dim str As String = "Fund=" + Fund + "BrokerCode" + Brocode + "SubBrokerCode" + SubbroCode + "Euin" + Euin + "Trdt" + Trdt + "OutputFlag" + Outflag + "AllowFlag" + Allowflag
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, System.DateTime.Now.ToString, "Ktrack_EUINValidation_Taltevia", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        Finally
        End Try
    End Function



#Region "nonbse"
    ''' <summary>
    ''' Stores a distributor link request built from agent, sub-broker, EUIN, scheme, IP address,
    ''' plan and option, and returns the procedure's result sets.
    ''' </summary>
    Public Function GenerateDistLinks(ByVal Reqno As String, ByVal agent As String, ByVal subbroker As String, ByVal euin As String, ByVal scheme As String, ByVal ipadd As String, ByVal customfund As String, ByVal Plan As String, ByVal opt As String) As DataSet
        Try
            ' VB compares Nothing equal to "", so both an empty and a Nothing scheme skip the
            ' split and are sent unchanged. "And" evaluates both sides, which is harmless here.
            If scheme <> "" And scheme <> Nothing Then
                ' "FUNDX~SCH01~G" yields "SCH01". A non-empty scheme with no "~" has no index 1,
                ' so it throws into the Catch and nothing is stored.
                scheme = scheme.Split("~"c)(1)
            End If
            Dim Ds As New DataSet
            Dim sqlComm As New SqlCommand
            Dim Conx As String
            Conx = System.Configuration.ConfigurationManager.AppSettings("117").ToString()
            Dim sqlCon As New SqlConnection(TamperProofStringDecode(Conx, "KBCONSTR"))
            Dim sqlDap As New SqlDataAdapter("miraeonline_distributorlinks_generate", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDap.SelectCommand.Parameters.Add("@dl_agentid", SqlDbType.VarChar, 15).Value = agent
            sqlDap.SelectCommand.Parameters.Add("@dl_subbroker", SqlDbType.VarChar, 15).Value = subbroker
            sqlDap.SelectCommand.Parameters.Add("@dl_euin", SqlDbType.VarChar, 40).Value = euin
            sqlDap.SelectCommand.Parameters.Add("@dl_scheme", SqlDbType.VarChar, 40).Value = scheme
            ' An address over 20 characters is cut, and a full IPv6 address can be up to 39.
            sqlDap.SelectCommand.Parameters.Add("@dl_ipaddress", SqlDbType.VarChar, 20).Value = ipadd
            sqlDap.SelectCommand.Parameters.Add("@dl_plan", SqlDbType.VarChar, 20).Value = Plan
            sqlDap.SelectCommand.Parameters.Add("@dl_option", SqlDbType.VarChar, 20).Value = opt
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim str As String = Reqno
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "miraeonline_distributorlinks_generate", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
    End Function

#End Region

#Region "DIstributorEmpanelment Non BSE"

    ''' <summary>
    ''' Sends five empanelment fields to the same insert procedure the full save uses, with no other
    ''' parameters. The procedure's remaining parameters therefore need defaults for this call to
    ''' succeed.
    ''' </summary>
    Public Function SaveDist_EmpanelmentForm(ByVal Reqno As String, ByVal email As String, ByVal agent_pin As String, ByVal mobile As String, ByVal pan As String, ByVal arncode As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim sqlComm As New SqlCommand
            Dim Conx As String = System.Configuration.ConfigurationManager.AppSettings("117").ToString()
            Dim sqlCon As New SqlConnection(TamperProofStringDecode(Conx, "KBCONSTR"))
            Dim sqlDap As New SqlDataAdapter("WB99_117_DistributorEmpanelmentForm_Insert", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDap.SelectCommand.Parameters.Add("@i_EMailID", SqlDbType.VarChar, 250).Value = email
            sqlDap.SelectCommand.Parameters.Add("@i_AgentPin", SqlDbType.VarChar, 20).Value = agent_pin
            sqlDap.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 25).Value = mobile
            sqlDap.SelectCommand.Parameters.Add("@i_IndividualPAN", SqlDbType.VarChar, 15).Value = pan
            sqlDap.SelectCommand.Parameters.Add("@i_RegNo", SqlDbType.VarChar, 100).Value = arncode
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim str As String = Reqno
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "miraeonline_distributorlinks_generate", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
    End Function


    ''' <summary>
    ''' Makes a five-digit OTP, mails it when an email is given, queues it as an SMS, and records it
    ''' in the OTP log. The incoming otp argument is always overwritten. Only the log step's result
    ''' sets, plus a status table, are returned.
    ''' </summary>
    Public Function GenerateEmpanelOtp(ByVal Reqno As String, ByVal fund As String, ByVal otp As String, ByVal mobile As String, ByVal email As String, ByVal arncode As String, ByVal active As String, ByVal ipadd As String) As DataSet
        Try
            ' Four bytes from the cryptographic generator are read as an unsigned 32-bit number.
            ' Using disposes the generator once they are read.
            Using Rng As New RNGCryptoServiceProvider()
                Dim rndBytes(3) As Byte
                Rng.GetBytes(rndBytes)
                ' The remainder mod 89999 lies in 0 to 89998, so the OTP lies in 10000 to 99998
                ' and always has five digits. For example, 100000 mod 89999 = 10001, which gives
                ' "20001".
                otp = CStr(10000 + CInt(BitConverter.ToUInt32(rndBytes, 0) Mod 89999UI))
            End Using
            ' Mail goes out before any database work. Empanelment_OtpMail handles its own failures
            ' and its reply is not checked, so a failed email does not stop the SMS and log steps.
            If email <> "" And email <> Nothing Then
                Empanelment_OtpMail(email, otp)
            End If
            Dim Ds As New DataSet
            Dim Ds1 As New DataSet
            Dim sqlComm As New SqlCommand
            Dim Conx As String = System.Configuration.ConfigurationManager.AppSettings("117").ToString()
            Dim sqlCon As New SqlConnection(TamperProofStringDecode(Conx, "KBCONSTR"))
            Dim sqlDap As New SqlDataAdapter("WB99_117_InsertSMSFeed_EMPANEL", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            ' A fund code over 5 characters is cut to 5, and a mobile number over 14 is cut to 14.
            sqlDap.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 5).Value = fund
            sqlDap.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 20).Value = ""
            sqlDap.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 12).Value = ""
            sqlDap.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 12).Value = ""
            sqlDap.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 14).Value = mobile
            sqlDap.SelectCommand.Parameters.Add("@i_MsgTrType", SqlDbType.VarChar, 20).Value = ""
            sqlDap.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 5000).Value = "Dear Investor, Your one time password(OTP) is " + otp + ". Taltevia Asset MF."
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            Dim DtErr As New DataTable
            DtErr.Columns.Add("Error_Code")
            DtErr.Columns.Add("Error_Message")
            DtErr.Columns.Add("EncryptionFlag")
            Dim drMir1 As DataRow
            drMir1 = DtErr.NewRow()
            drMir1("Error_Code") = "0"
            drMir1("Error_Message") = "Success"
            drMir1("EncryptionFlag") = "Y"
            DtErr.Rows.Add(drMir1)
            ' The status table is appended after the procedure's result sets. If the procedure
            ' returned one table, the status table becomes Tables(1) and is renamed DtData. If it
            ' returned none, the status table itself becomes Dtinformation. Ds is not returned, so
            ' these names never reach the caller.
            Ds.Tables.Add(DtErr)
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If

            ' The log insert reuses the same connection object, and each Fill opens and closes it,
            ' so the two calls share no open connection or transaction. A failure here comes after
            ' the SMS row has already been queued.
            Dim sqlDap1 As New SqlDataAdapter("WB99_117_INSERT_EmpanelOTP_LOG", sqlCon)
            sqlDap1.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDap1.SelectCommand.Parameters.Add("@i_arncode", SqlDbType.VarChar, 25).Value = arncode
            sqlDap1.SelectCommand.Parameters.Add("@i_otp", SqlDbType.VarChar, 20).Value = otp
            sqlDap1.SelectCommand.Parameters.Add("@i_mobile", SqlDbType.VarChar, 20).Value = mobile
            sqlDap1.SelectCommand.Parameters.Add("@i_email", SqlDbType.VarChar, 500).Value = email
            sqlDap1.SelectCommand.Parameters.Add("@i_active", SqlDbType.VarChar, 10).Value = active
            sqlDap1.SelectCommand.Parameters.Add("@i_ipaddress", SqlDbType.VarChar, 255).Value = ipadd
            sqlDap1.SelectCommand.CommandTimeout = 1000
            sqlDap1.Fill(Ds1)
            Dim DtErr1 As New DataTable
            DtErr1.Columns.Add("Error_Code")
            DtErr1.Columns.Add("Error_Message")
            DtErr1.Columns.Add("EncryptionFlag")
            Dim drMir2 As DataRow
            drMir2 = DtErr1.NewRow()
            drMir2("Error_Code") = "0"
            drMir2("Error_Message") = "Success"
            drMir2("EncryptionFlag") = "Y"
            DtErr1.Rows.Add(drMir2)
            ' With one table from the log procedure, callers find that table as Dtinformation and
            ' the success row as DtData. "Success" here means only that neither Fill threw.
            Ds1.Tables.Add(DtErr1)
            If (Ds1.Tables.Count > 1) Then
                Ds1.Tables(0).TableName = "Dtinformation"
                Ds1.Tables(1).TableName = "DtData"
            Else
                Ds1.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds1
        Catch ex As Exception
            Dim str As String = Reqno
            ' Every failure in this method is logged under this one name, from reading the random
            ' bytes to the log insert.
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "WB99_117_INSERT_EmpanelOTP_LOG", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Sends an HTML email holding the OTP through the SMTP server named in the settings. It
    ''' returns a one-row success table once sending completes. Failures are logged and returned as
    ''' an error reply that carries the exception text.
    ''' </summary>
    Public Function Empanelment_OtpMail(ByVal email As String, ByVal otp As String) As DataSet
        Dim dr As DataRow : Dim dt As DataTable
        Try
            Dim Invtmailconfirm As String = "Y"
            Dim Ds As New DataSet()
            Dim enc As New EncodingDecoding()
            Dim fromAddress As String = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_MiraeditSMS").ToString()
            Using message As New MailMessage()
                Dim status As String = Nothing
                email = System.Web.HttpUtility.UrlDecode(email)

                Dim Custfundname As String = GetCustomFundDesc("117")
                If Invtmailconfirm = "Y" Then
                    Using ConfirmSmtp As New SmtpClient()

                    ' Host, user name, password and port all come from AppSettings. A missing key
                    ' or a non-numeric port throws before anything is sent. The connection
                    ' requires SSL.
                    ConfirmSmtp.Host = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
                    ConfirmSmtp.Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString(), System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString())
                    ConfirmSmtp.Port = Convert.ToInt32(System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString())
                    ConfirmSmtp.EnableSsl = True
                    Dim SendFrom As String = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_MiraeditSMS").ToString()

                    message.From = New MailAddress(SendFrom)
                    message.Subject = "Taltevia DIT OTP"
                    ' To.Add accepts a comma-separated list, so each address in the string
                    ' receives the mail. An address it cannot parse throws into the Catch.
                    message.[To].Add(email)
                    Dim sb_cfm As New StringBuilder()
                    sb_cfm.Append("<table width='85%'><tr><td><span>Dear <b>Investor,</b></span></td></tr><tr><td><br></td></tr>")
                    sb_cfm.Append("<tr><td><span>Greetings from Taltevia Asset Mutual Fund!!</span></td></tr><tr><td><br></td></tr>")
                    ' The expiry shown is the server's current time plus 15 minutes, written in
                    ' the server's culture format. This method does not record that expiry
                    ' anywhere.
                    sb_cfm.Append("<tr><td><span>Your one time password (OTP) is " + otp + " It is valid till " + CStr(DateTime.Now.AddMinutes(15)) + "</span></td></tr><tr><td><br></td></tr>")
                    sb_cfm.Append("<tr><td></td></tr><tr><td><br></td></tr>")
                    sb_cfm.Append("<tr><td><span>Should you require any other assistance or clarifications, kindly call us on 1800 000 0000 or email us at customercare@fundhouse.example and our customer care executives will be happy to help you.</span></td></tr><tr><td><br></td></tr>")
                    sb_cfm.Append("<tr><td><span>Thanking you for your continued patronage and Assuring you of our best services at all times.</span></td></tr><tr><td><br></td></tr>")
                    sb_cfm.Append("</table>")
                    sb_cfm.Append("With Best Regards,<br/>")
                    sb_cfm.Append("Team-Investor Relations<br/>")
                    sb_cfm.Append("Taltevia Asset Mutual Fund")
                    message.IsBodyHtml = True
                    message.Body = sb_cfm.ToString()
                    message.Headers.Add("X-APIHEADER", "Taltevia_" + otp + "_All_123456_" + otp)
                    ' Send blocks until the server accepts the message and throws on SMTP failure.
                    ' Reaching the next line therefore means the server took it.
                    ConfirmSmtp.Send(message)
                    ' DeliveryNotificationOptions is never set on this message, so it keeps its
                    ' default, None, whose value is 0. The success table is therefore returned
                    ' after every send that did not throw.
                    status = CStr(CInt(message.DeliveryNotificationOptions))

                    If status = "0" Then
                        Dim DtErr As New DataTable
                        DtErr.Columns.Add("Error_Code")
                        DtErr.Columns.Add("Error_Message")
                        DtErr.Columns.Add("EncryptionFlag")
                        dr = DtErr.NewRow()
                        dr("Error_Code") = "0"
                        dr("Error_Message") = "Success"
                        dr("EncryptionFlag") = "Y"
                        DtErr.Rows.Add(dr)
                        Ds.Tables.Add(DtErr)
                        If (Ds.Tables.Count > 1) Then
                            Ds.Tables(0).TableName = "Dtinformation"
                            Ds.Tables(1).TableName = "DtData"
                        Else
                            Ds.Tables(0).TableName = "Dtinformation"
                        End If
                        Return Ds
                    End If
                    End Using
                End If
                ' If status were anything other than "0", the DataSet returned here would have no
                ' tables.
                Return Ds
            End Using

        Catch ex As Exception
            ' Unlike the other methods, this one logs the email address as the reference and
            ' passes the exception message itself back to the caller.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "", email)
            Return GetErrorcode(100, ex.Message.ToString())
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Checks an OTP against a registration code through a stored procedure. Whether it matches,
    ''' and any expiry, is decided there and reported in the returned result sets.
    ''' </summary>
    Public Function ValidateEmpanelOtp(ByVal Reqno As String, ByVal arncode As String, ByVal otp As String) As DataSet
        Try
            Dim Ds As New DataSet
            Dim sqlComm As New SqlCommand
            Dim Conx As String = System.Configuration.ConfigurationManager.AppSettings("117").ToString()
            Dim sqlCon As New SqlConnection(TamperProofStringDecode(Conx, "KBCONSTR"))
            Dim sqlDap As New SqlDataAdapter("WB99_117_Validate_EmpanelOTP", sqlCon)
            sqlDap.SelectCommand.CommandType = CommandType.StoredProcedure
            sqlDap.SelectCommand.Parameters.Add("@i_arncode", SqlDbType.VarChar, 25).Value = arncode
            ' The five-digit OTPs from GenerateEmpanelOtp fit the 10-character limit. A longer
            ' value would be truncated before it reaches the procedure.
            sqlDap.SelectCommand.Parameters.Add("@i_OTP", SqlDbType.VarChar, 10).Value = otp
            sqlDap.SelectCommand.CommandTimeout = 1000
            sqlDap.Fill(Ds)
            If (Ds.Tables.Count > 1) Then
                Ds.Tables(0).TableName = "Dtinformation"
                Ds.Tables(1).TableName = "DtData"
            Else
                Ds.Tables(0).TableName = "Dtinformation"
            End If
            Return Ds
        Catch ex As Exception
            Dim str As String = Reqno
            Me.WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "WB99_117_Validate_EmpanelOTP", str)
            Return GetErrorcode(100, Reqno + "Error occured while processing the Request")
        End Try
    End Function

#End Region

End Class
