' Builds and sends a registration acknowledgment email, and wraps three stored-procedure calls for
' OTP requests, terms-and-conditions confirmation and SIP fund details, all as members of the
' partial GetData class. The mail method assembles an HTML body whose greeting, signature, footer,
' sender and subject depend on the module name and custom fund. It then sends the body through a
' late-bound CDO message configured from app settings. The OTP method either delegates to
' fnEmailOTP_byfolio or, like the other two, runs a procedure through a SqlDataAdapter on a
' connection string read from app settings and passed through TamperProofStringDecode. On an
' exception the data methods log their inputs and return the DataSet from GetErrorcode with code
' 100.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Text
Imports System.Security.Cryptography
Imports PrisavoModulesJson
Imports CDSL_ProductionServices.DPServices

Partial Public Class GetData

#Region "Public Function"

    ''' <summary>
    ''' Sends one HTML acknowledgment to the FolioMailid of the first row in the second table of
    ''' dsinvdetails, and attaches the file path in attachment when it is given. Every step sits in
    ''' one Try. A missing setting, a short dataset or an SMTP failure therefore stops the send and
    ''' is only written to the log.
    ''' </summary>
    Public Function SendConfMail_New(ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal userid As String, ByVal moduleName As String, ByVal customfund As String) As String
        Dim objEmail As Object
        Try
            ' Each AppSettings read ends in ToString, so a missing key throws
            ' NullReferenceException here, and the catch logs it before any mail object exists.
            Dim ServerName As String = ConfigurationManager.AppSettings("Server").ToString
            Dim smtpUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString
            Dim smtpPassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString
            Dim smtpserverport As String = ConfigurationManager.AppSettings("smtpserverport").ToString
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Dim strmsg As New System.Text.StringBuilder()
            ' Looked up on every call, but used only in the DORVIMEX and VELNEBEX arms.
            Dim CustomFundDesc As String = GetCustomFundDesc(customfund)
            ' moduleName is upper-cased before each comparison, so "karvymfs" and "KARVYMFS" pick
            ' the same arm. A Nothing moduleName throws at the first ToUpper and ends in the
            ' catch.
            strmsg.Append("<table width='85%'><tr><td><b>Dear Investor,<b></td></tr>")
            strmsg.Append("<tr><td>&nbsp;</td></tr>")
            strmsg.Append("<tr><td><br></td></tr>")

            ' The same four cases recur for greeting, signature, footer, From and subject:
            ' KARVYMFS, DORVIMEX or VELNEBEX with a non-empty customfund, and an empty module
            ' name. Any other input adds none of these lines, so a new channel must be added
            ' to all five chains.
            If moduleName.ToUpper = "KARVYMFS" Then
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Thanks for using the KFintech MFS website and registering for Investor services. We hope you would have already registered for our online services and are aware of your login credentials </td></tr>")
            ElseIf moduleName.ToUpper = "DORVIMEX" And customfund <> "" Then
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Thanks for using the " & CustomFundDesc & " and registering for Investor services. We hope you would have already registered for our online services and are aware of your login credentials. </td></tr>")
            ElseIf moduleName.ToUpper = "VELNEBEX" And customfund <> "" Then
                ' Only this arm puts the user ID and a login link in the body. Messages for the
                ' other channels never show userid.
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Congratulations on registering with Elvonex Mutual! We're very happy to have you on board.</td></tr>")

                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'> Please find below your User ID.</td></tr>")
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'> User ID:" & userid & "</td></tr>")

                Dim strVelnebexLoginUrl As String = ""
                ' The link target comes straight from the ElvonexLoginURL app setting.
                strVelnebexLoginUrl = ConfigurationManager.AppSettings("ElvonexLoginURL").ToString
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'> <a href='" & strVelnebexLoginUrl & "'>Login</a> and start investing for your financial goals right away! </td></tr>")
            ElseIf moduleName.ToUpper = "" Then
                ' An empty module name is treated as the mobile-app channel.
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Thanks for using the KFintech Mobile APP LanroDexKart and registering for Investor services. We hope you would have already registered for our online services and are aware of your login credentials.</td></tr>")
            End If

            ' The "Best Regards" line is appended for every input. When no greeting or signature
            ' arm matched, the body holds only this closing, the footer spacing and the risk
            ' notice.
            strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>Best Regards,</td></tr>")
            If moduleName.ToUpper = "KARVYMFS" Then
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>KFintech MFS team</b></td></tr>")
            ElseIf moduleName.ToUpper = "DORVIMEX" And customfund <> "" Then
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>" & CustomFundDesc & " team</b></td></tr>")
            ElseIf moduleName.ToUpper = "VELNEBEX" And customfund <> "" Then
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>" & CustomFundDesc & " team</b></td></tr>")
            ElseIf moduleName.ToUpper = "" Then
                strmsg.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>LanroDexKart team</b></td></tr>")
            End If
            strmsg.Append("<tr><td>&nbsp;</td></tr>")
            strmsg.Append("<tr><td>&nbsp;</td></tr>")
            If moduleName.ToUpper = "KARVYMFS" Then
                ' The dd/MM/yyyy format with InvariantCulture keeps slashes as separators whatever
                ' the server's regional settings are.
                strmsg.Append("<tr><td><P><small><small><i>Sent from KFintech MFS Support at: " & Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "</i></td></tr>")
            ElseIf moduleName.ToUpper = "DORVIMEX" And customfund <> "" Then
                strmsg.Append("<tr><td><P><small><small><i>Sent from " & CustomFundDesc & " at: " & Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "</i></td></tr>")
            ElseIf moduleName.ToUpper = "VELNEBEX" And customfund <> "" Then
                strmsg.Append("<tr><td><P><small><small><i>Sent from " & CustomFundDesc & " at: " & Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "</i></td></tr>")
            ElseIf moduleName.ToUpper = "" Then
                strmsg.Append("<tr><td><P><small><small><i>Sent from Mobile APP LanroDexKart  at: " & Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "</i></td></tr>")
            End If

            strmsg.Append("<tr><td><br><hr /><i>Risk Factors : Please be aware that there is a risk that statements requested via email can be intercepted by hackers while en-route to your mailbox, or seen by unauthorised individuals if your inbox security is inadequate.</i></td></tr>")
            strmsg.Append("</table></body></html>")

            ' CreateObject returns the CDO message into an Object, so members such as htmlBody and
            ' subject are resolved at runtime. An unregistered component or an unknown member
            ' fails only when that line runs, and the failure goes to the catch.
            objEmail = CreateObject("CDO.Message")
            ' The six transport values are passed as the strings read from configuration. Update
            ' commits them to the message's configuration before Send uses them.
            With objEmail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = ServerName
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With

            With objEmail.Fields
                ' The custom header marks each message with a fixed prefix followed by userid. Its
                ' own Update commits it separately from the transport fields.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "KFinkart_SendConfMail_New_All_123456_" & userid
                .Update()
            End With
            ' From is chosen with the same four cases in a different order. Their tests exclude
            ' each other, so the order does not change the result, but any other input leaves From
            ' unassigned here.
            If moduleName.ToUpper = "KARVYMFS" Then
                objEmail.From = ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString()
            ElseIf moduleName.ToUpper = "" Then
                objEmail.From = ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            ElseIf moduleName.ToUpper = "DORVIMEX" And customfund <> "" Then
                objEmail.From = ConfigurationManager.AppSettings("CustomfundEmailId").ToString()
            ElseIf moduleName.ToUpper = "VELNEBEX" And customfund <> "" Then
                objEmail.From = ConfigurationManager.AppSettings("ElvonexEmailId").ToString()
            End If

            ' The recipient comes from column FolioMailid of row 0 in table 1. dsinvdetails
            ' therefore needs at least two tables and a row in the second, or the indexer throws
            ' and nothing is sent.
            objEmail.To = dsinvdetails.Tables(1).Rows(0)("FolioMailid")

            If moduleName.ToUpper = "KARVYMFS" Then
                objEmail.subject = "KFintech MFS website - Registration Acknowledgment"
            ElseIf moduleName.ToUpper = "" Then
                objEmail.subject = "KFintech Mobile APP LanroDexKart -  Registration Acknowledgment"
            ElseIf moduleName.ToUpper = "DORVIMEX" And customfund <> "" Then
                objEmail.subject = CustomFundDesc & " -  Registration Acknowledgment"
            ElseIf moduleName.ToUpper = "VELNEBEX" And customfund <> "" Then
                objEmail.subject = CustomFundDesc & " -  Registration Acknowledgment"

            End If

            objEmail.htmlBody = strmsg.ToString

            ' attachment must not be Nothing, because Trim is called on it. A blank or
            ' whitespace-only path skips AddAttachment.
            If attachment.Trim <> "" Then
                objEmail.AddAttachment(attachment)
            End If

            objEmail.Send()
            objEmail = Nothing

        Catch ex As Exception
            ' Only the exception message and source are logged, tagged with the method name and
            ' userid. The caller gets no signal that sending failed.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "SendConfMail_New", userid)
        End Try
    End Function
    ''' <summary>
    ''' Routes an OTP request by which contact field is filled. With a folio and an email, no mobile
    ''' and TrType S in any case, it returns the DataSet from fnEmailOTP_byfolio. With an empty
    ''' email and a mobile number, it runs the Ktrack_MultiRed_Otp procedure instead. The two
    ''' conditions exclude each other, since one needs Email filled and the other empty. Any other
    ''' mix, such as both email and mobile filled, returns an empty DataSet with no tables.
    ''' </summary>
    Public Function Ktrack_MultiRed_Otp(ByVal ReqNo As String, ByVal Fund As String, ByVal TrType As String, ByVal Folio As String, ByVal Ihno As String, _
                                     ByVal Amount As String, ByVal Mobile As String, ByVal MsgTrType As String, ByVal OtpPin As String, ByVal ModuleName As String, _
                                    ByVal Scheme As String, ByVal Email As String, ByVal customfund As String) As DataSet
        Try
            Dim EncD As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr As String
            constr = ConfigurationManager.AppSettings("MFDWEB").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))

            ' VB's And evaluates every operand, so TrType.ToUpper runs even when Folio is empty. A
            ' Nothing TrType therefore throws here and lands in the catch.
            If Folio <> "" And Email <> "" And Mobile = "" And TrType.ToUpper = "S" Then
                ds = fnEmailOTP_byfolio(Email, OtpPin, TrType, "", ModuleName, customfund)
            End If

            If Email = "" And Mobile <> "" Then
                Dim sda As New SqlDataAdapter("Ktrack_MultiRed_Otp", con)
                sda.SelectCommand.CommandType = CommandType.StoredProcedure
                sda.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
                sda.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 20).Value = TrType
                sda.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 250).Value = Folio
                sda.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 12).Value = Ihno
                sda.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 150).Value = Amount
                sda.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 12).Value = Mobile
                sda.SelectCommand.Parameters.Add("@i_MsgTrType", SqlDbType.VarChar, 20).Value = MsgTrType
                sda.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 20).Value = OtpPin
                sda.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 20).Value = Scheme
                ' Inside this arm Email is always empty, so @i_Email is always sent as an empty
                ' string.
                sda.SelectCommand.Parameters.Add("@i_Email", SqlDbType.VarChar, 20).Value = Email
                sda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund

                ' CommandTimeout is in seconds, so 1000 allows about 16.7 minutes for the
                ' procedure.
                sda.SelectCommand.CommandTimeout = 1000
                ' The connection is never opened explicitly. Fill opens the closed connection and
                ' closes it again when it finishes.
                sda.Fill(ds)
                ' With two or more result sets, the first two become Dtinformation and DtData and
                ' any further ones keep their default names. With one result set, only the first
                ' is renamed. With none, Tables(0) throws and the catch returns the error DataSet.
                If ds.Tables.Count > 1 Then
                    ds.Tables(0).TableName = "Dtinformation"
                    ds.Tables(1).TableName = "DtData"
                Else
                    ds.Tables(0).TableName = "Dtinformation"
                End If

            End If

            Return ds
        Catch ex As Exception
            Dim strerr As String
            ' The logged parameter string masks the OTP as **** and leaves out Email and
            ' customfund.
            strerr = "@i_Fund=" & Fund & ",@i_TrType=" & TrType & ",@i_Folio=" & Folio & ",@Ihno=" & Ihno & ",@Amount=" & Amount & ",@MsgTrType=" & MsgTrType & ",@i_MobileNo=" & Mobile & ",@i_OtpNo=" & "****" _
                       & ",@Scheme=" & Scheme
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "Ktrack_MultiRed_Otp", strerr)
            ' GetErrorcode gets code 100 and a message with ReqNo joined directly in front. ReqNo
            ' "R1", for example, gives "R1Error occured while processing the Request".
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        End Try
    End Function
    Public Function acceptTermsConditions(ByVal ReqNo As String, ByVal uid As String, ByVal moduleName As String, ByVal CustomFund As String) As DataSet
        Try
            Dim EncD As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr As String
            constr = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))

            Dim sda As SqlDataAdapter
            If moduleName.ToUpper = "KARVYMFS" Then
                sda = New SqlDataAdapter("ktrack_tc_flg_confirm", con)
                sda.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = uid
                sda.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = CustomFund
            ElseIf moduleName.ToUpper = "KARVYMFS" Or CustomFund <> "" Then
                sda = New SqlDataAdapter("ktrack_tc_flg_confirm", con)
                sda.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 50).Value = uid
                sda.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = CustomFund
            Else
                sda = New SqlDataAdapter("Ktrack_TermsandConditions", con)
            End If
            ' CommandType and timeout are set after the arms, so they apply to whichever adapter
            ' was built.
            sda.SelectCommand.CommandType = CommandType.StoredProcedure
            sda.SelectCommand.CommandTimeout = 1000
            sda.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim strerr As String
            strerr = "@uid=" & uid
            ' The log names both procedures because it does not record which one was chosen. Only
            ' uid is included in it.
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "ktrack_tc_flg_confirm,Ktrack_TermsandConditions", strerr)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        End Try
    End Function

    ''' <summary>
    ''' Returns SIP fund details for a PAN from ktrack_get_sipfundsdetails_Yearflag on the MFDWEB
    ''' connection. It passes yearflag and customfund through unchanged, and its result tables are
    ''' renamed the same way as in the OTP method.
    ''' </summary>
    Public Function getSipFundDetails(ByVal ReqNo As String, ByVal pan As String, ByVal yearflag As String, ByVal customfund As String) As DataSet
        Try
            Dim EncD As New EncodingDecoding
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim constr As String
            constr = ConfigurationManager.AppSettings("MFDWEB").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))

            Dim sda As New SqlDataAdapter("ktrack_get_sipfundsdetails_Yearflag", con)
            sda.SelectCommand.CommandType = CommandType.StoredProcedure
            sda.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 50).Value = pan
            sda.SelectCommand.Parameters.Add("@Yearflag", SqlDbType.VarChar, 50).Value = yearflag
            sda.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund


            sda.SelectCommand.CommandTimeout = 1000
            sda.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            Dim strerr As String
            strerr = "@Pan=" & pan
            ' This method logs through WriteLogNew and records only the PAN with its procedure
            ' label.
            WriteLogNew(ReqNo, ex.Message, ex.Source, Date.Now.ToString, "ktrack_get_sipfundsdetails", strerr)
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        End Try
    End Function

#End Region

End Class
