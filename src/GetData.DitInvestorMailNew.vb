' Builds and sends an HTML email asking an investor to authorise a purchase or SIP that an advisor
' set up for them, and records a notification about it. PrepareMail_TalteviaDIT_Inv_New reads row
' 0 of tables 1, 2 and 3 of the supplied DataSet for transaction, investor and distributor fields,
' maps the transaction code to a display label and assembles the body around a confirm button that
' links to the given url. It then looks up an investor token from the PAN, logs the event, saves a
' notification whose wording depends on Distflag, and sends the mail through a late-bound
' CDO.Message configured from appSettings. Any exception along the way is logged and not rethrown.
Imports Microsoft.VisualBasic
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Data
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Json
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Description
Imports System.Text
Imports System.Net.Mail
Imports System.Web
Imports System.Configuration
Imports System.Runtime.Serialization.Formatters.Binary
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.Script.Serialization
Imports System.Web.HttpContext
Imports System.Math
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Xml.Linq
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.Encoding
Imports System.Security.Cryptography.Xml
Partial Public Class GetData

    ''' <summary>
    ''' Expects Dstraninfo to hold at least four tables, with tables 1 to 3 each having at least one
    ''' row, because row 0 is read without a row check; a missing table or row throws into the Catch
    ''' and no mail goes out. attachment is a file path handed to CDO, and url becomes the confirm
    ''' button's link.
    ''' </summary>
    Public Function PrepareMail_TalteviaDIT_Inv_New(ByVal Dstraninfo As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, ByVal pangno As String, Os As String, ByVal Distflag As String, ByVal otp As String) As String

        Dim mesg As String
        Dim ihno As String
        Dim appno As String
        Dim schname As String
        Dim fname As String = ""
        Dim Amount As String
        Dim SIPAmount As String
        Dim emailid As String
        Dim lname As String
        Dim userregion As String
        Dim Supp_email As String
        Dim ManagerName As String
        Dim role As String
        Dim signaturepath As String
        Dim Bccemail As String
        Dim pType As String
        Dim Sender_email As String
        Dim ToEmail As String
        Dim smtphost As String
        Dim smtpuser As String
        Dim smtppass As String
        Dim smtpserverport As String
        Dim Smtpsendusing As String
        Dim smtpauthenticate As String
        Dim htmlstring As String
        Dim subject As String
        Dim FromEmail As String
        Dim pstr() As String
        Dim Supp_CCemail As String
        Dim distbccmail As String
        Dim NomineeDetails As String
        Dim GUARDIANNAME As String
        Dim GUARDIANPANNO As String
        Dim TEMP_GUARDIANPANNO As String
        Dim Distributor_email As String
        Dim DistributorName As String
        Dim DivOp As String
        Dim ENAch As String
        Dim trantype As String
        Dim trandate As String
        Dim schdesc As String
        Dim URNno As String
        Dim InvTokenn As String
        Try
            Bccemail = "notifications@registrar.example"
            ' A missing appSettings key yields Nothing, so ToString throws here and control goes
            ' to the Catch before any body is built.
            smtphost = ConfigurationManager.AppSettings("Server").ToString()
            smtpuser = ConfigurationManager.AppSettings("smtpUserName").ToString()
            smtppass = ConfigurationManager.AppSettings("smtpPassword").ToString()
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString()
            Smtpsendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Sender_email = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            Dim smessage As New StringBuilder
            Dim value As String = ""
            Dim InvTokenNo As String

            Dim todayMmDdYyyy As String


            
            ' Each field is read only when its column exists; otherwise the variable stays
            ' Nothing, which VB's = and <> treat as equal to "".
            If Dstraninfo.Tables(1).Columns.Contains("ihno") Then ihno = Dstraninfo.Tables(1).Rows(0)("ihno") 'investor holdingno

            If Dstraninfo.Tables(1).Columns.Contains("TrType") Then trantype = Dstraninfo.Tables(1).Rows(0)("TrType")

            If Dstraninfo.Tables(1).Columns.Contains("appno") Then appno = Dstraninfo.Tables(1).Rows(0)("appno")

            If Dstraninfo.Tables(1).Columns.Contains("Amount") Then Amount = Dstraninfo.Tables(1).Rows(0)("Amount")
            ' NEW and SIP are matched case-insensitively and replaced by the exact labels that the
            ' body and subject tests below compare against. Any other code, such as ISIP, keeps
            ' its raw value, so neither opening paragraph matches it. If the TrType column is
            ' absent, trantype is Nothing and ToUpper throws into the Catch.
            If trantype.ToUpper = "NEW" Then
                trantype = "New Purchase"
            ElseIf trantype.ToUpper = "SIP" Then
                trantype = "New Purchase With SIP"
            End If

            ' A positive SIP amount switches the type to SIP even when TrType said NEW. An empty
            ' (null) cell counts as zero.
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") Then
                ' Val reads the leading number of the text, so "1500" gives 1500 and non-numeric
                ' text gives 0. A numeric cell of 1500 formats as "1500.00", but a text cell
                ' passes through the format unchanged.
                If Val(System.Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))) > 0.0 Then
                    SIPAmount = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))
                    trantype = "New Purchase With SIP"
                End If

            End If
            If Dstraninfo.Tables(1).Columns.Contains("URNNo") Then URNno = System.Convert.ToString(Dstraninfo.Tables(1).Rows(0)("URNNo")) 'URN no in case of distributor flow

            If Dstraninfo.Tables(2).Columns.Contains("Email") Then emailid = System.Convert.ToString(Dstraninfo.Tables(2).Rows(0)("Email")) 'investor email
            If Dstraninfo.Tables(3).Columns.Contains("Distributor_Email") Then Distributor_email = System.Convert.ToString(Dstraninfo.Tables(3).Rows(0)("Distributor_Email"))
            If Dstraninfo.Tables(3).Columns.Contains("Distributor_name") Then DistributorName = System.Convert.ToString(Dstraninfo.Tables(3).Rows(0)("Distributor_name"))
            ' Overwrites the pangno argument with the application PAN when that column exists; the
            ' token lookup below uses whichever value remains.
            If Dstraninfo.Tables(2).Columns.Contains("app_pangno") Then pangno = Dstraninfo.Tables(2).Rows(0)("app_pangno")

            ' Name fallback order is dd_lname from the transaction table, then Investor_name from
            ' the investor table; if both are empty the greeting falls back to "Investor".
            If lname = "" Then If Dstraninfo.Tables(1).Columns.Contains("dd_lname") Then lname = Dstraninfo.Tables(1).Rows(0)("dd_lname").ToString()
            If lname = "" Then If Dstraninfo.Tables(2).Columns.Contains("Investor_name") Then lname = Dstraninfo.Tables(2).Rows(0)("Investor_name")
            If Dstraninfo.Tables(2).Columns.Contains("schdesc") Then schdesc = Dstraninfo.Tables(2).Rows(0)("schdesc")

            Dim logourl As String = ConfigurationManager.AppSettings("Miraelogo")
            smessage.Append("<html><body><table width='85%'><tr><td><img src='" & logourl & "' /></td></tr>")
            smessage.Append("<tr><td>&nbsp;</td></tr>")
            If lname <> "" Then
                ' Names, amounts, scheme text and the url are HtmlEncoded before insertion, so
                ' markup characters in the data show as text rather than altering the mail.
                smessage.Append("<tr><td>Dear <b>" & HttpUtility.HtmlEncode(lname) & " ,</b></td></tr>")  ' Dear customer

            Else
                smessage.Append("<tr><td>Dear <b>Investor ,</b></td></tr>")

            End If

            smessage.Append("<tr><td>&nbsp;</td></tr>")

            smessage.Append("<tr><td><br></td></tr>")




            smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Contoso Investments !!</span></td></tr>")

            smessage.Append("<tr><td>&nbsp;</td></tr>")


            ' Plain purchase gets its own paragraph, a Confirm Purchase button and its own footer
            ' lines.
            If trantype = "New Purchase" Then

                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(DistributorName) & " has recommended you to invest " & HttpUtility.HtmlEncode(Amount) & " in " & HttpUtility.HtmlEncode(schdesc) & ".</span></td></tr>")
                smessage.Append("<tr><td>&nbsp;</td></tr>")

                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you wish to invest, kindly proceed by clicking on the below link. Upon clicking the link, you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</td></tr>")

                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the transaction so generated for you, and upon confirmation you will be redirected to the payment gateway for requisite payment.</span></td></tr>")

                smessage.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlEncode(url) & "'>Confirm Purchase</a></td></tr>")


                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-0000-000 or email to: customercare@fundhouse.example </td></tr>")
                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")

                smessage.Append("<tr><td>&nbsp;</td></tr>")
            End If
            If trantype = "New Purchase With SIP" Then
                ' The SIP label adds "Rs." before the amount and names the SIP route. The lump-sum
                ' Amount is shown here, not the formatted SIPAmount.
                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(DistributorName) & " has recommended you to invest Rs. " & HttpUtility.HtmlEncode(Amount) & " in " & HttpUtility.HtmlEncode(schdesc) & ", through the Systematic Investment route (SIP).</span></td></tr>")

            End If
            ' From here to the sign-off, lines sit outside both type blocks and are appended for
            ' every transaction type.
            smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SIP transaction so generated for you, and kindly proceed by clicking on the below link.Upon clicking the link, you will receive an OTP on your registered Email ID / Mobile number, which will authenticate the link to proceed further.</span></td></tr>")

            smessage.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlEncode(url) & "'>Confirm SIP</a></td></tr>")

            smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-0000-000 or email to: customercare@fundhouse.example </td></tr>")
            smessage.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")

            smessage.Append("<tr><td>&nbsp;</td></tr>")


            smessage.Append("<tr><td>Warm Regards,</td></tr>")
            smessage.Append("<tr><td>Team-Investor Relations</td></tr>")
            smessage.Append("<tr><td>Contoso Investments </td></tr>")

            ' The market-risk disclaimer is added only for the two mapped labels; an unmapped code
            ' ends the body at the sign-off.
            If trantype = "New Purchase" Or trantype = "New Purchase With SIP" Then
                smessage.Append("<tr><td><br><br><br><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
            End If


            smessage.Append("</table></body></html>")


            ' A non-empty PAN is exchanged for an investor token through checkinvtoken; without a
            ' PAN the token passed to the notification is empty.
            If (Not (pangno = "")) Or (pangno <> vbNullString) Then
                InvTokenNo = checkinvtoken(pangno)
            Else
                InvTokenNo = ""
            End If

            ' Takes the current date as dd-MM-yyyy and swaps its first two parts into MM-dd-yyyy.
            todayMmDdYyyy = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1) & "-" & String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0) & "-" & String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)
            Dim Trdate As String = ""

            ' A slash date with exactly three parts has its first two parts swapped and is
            ' rejoined with dashes, so "10/4/X" becomes "4-10-X". Any other shape leaves Trdate
            ' empty.
            If trandate <> "" Then
                pstr = trandate.Split("/")
                If pstr.Length = 3 Then

                    Trdate = trandate.Split("/")(1) & "-" & trandate.Split("/")(0) & "-" & trandate.Split("/")(2)
                End If
            End If
            ' With a holding number, the code logs under 200100/pk11 and saves a notification.
            ' With only an application number, it logs under 200200/pk22 and saves nothing. With
            ' neither, nothing is logged, but the mail below is still sent.
            If ihno <> "" Then
                WriteLog_WithRef("200100", "pk11" & todayMmDdYyyy, "pk11" & Trdate, Date.Now.ToString(), "ktrack_dist_signup ", "pk11")

                ' Distflag is compared case-insensitively. The "G" branch uses RM wording and
                ' passes userid, fname (still empty), the PAN and Os.
                If Distflag.ToUpper = "G" Then

                    

                    Save_distnotofications("117", todayMmDdYyyy, trantype, trantype, "Authorisation required for RM Initiated   " & trantype & " Transaction - Ref " & appno, Trdate, userid, fname, appno, InvTokenNo, pangno, url, Os)
                    ''//117 is the process code from dist_notifi_processmaster.
                Else
                    Dim op As String
                    ' The non-G branch uses distributor wording and passes the investor name, "0",
                    ' an empty value and a fixed literal in place of userid, fname, PAN and Os.
                    Save_distnotofications("117", todayMmDdYyyy, trantype, trantype, "Authorisation required for Distributor Initiated " & trantype & " Transaction – Ref " & appno, Trdate, lname, "0", appno, InvTokenNo, value, url, "vesrsion")
                    ''//117 is the process code from dist_notifi_processmaster.


                End If


            ElseIf appno <> "" Then

                WriteLog_WithRef("200200", "pk22" & todayMmDdYyyy, "pk22" & Trdate, Date.Now.ToString(), "ktrack_dist_signup ", "pk22")
            End If

            ' CDO.Message is created by ProgID through late binding, so member names below are
            ' resolved only at run time. The configuration Update call commits the SMTP fields;
            ' without it the message would not use them when sending.
            Dim objMsg As Object = CreateObject("CDO.Message")
            With objMsg.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtphost
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = Smtpsendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpuser
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtppass
                .Update()
            End With
            With objMsg.Fields
                ' A custom X-APIHEADER header tags the mail with a fixed prefix followed by
                ' region, first name and application number, separated by underscores.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" & userregion & "_" & fname & "_" & appno
                .Update()
            End With

            objMsg.From = Sender_email

            Supp_CCemail = ""


            ' The mail goes only to the investor address from table 2, with the Bcc list taken
            ' from appSettings.
            objMsg.To = emailid   ' investor mailid

            objMsg.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")

            If pType = "ENACH" Then
                If trantype = "ISIP" Then
                    objMsg.subject = "Authorisation required for Distributor Initiated " & pType & " SIP Transaction – Ref " & appno
                End If
            Else
                ' The subject names the type label and the application number, e.g. "Authorisation
                ' required for Distributor Initiated New Purchase With SIP Transaction – Ref "
                ' followed by appno.
                objMsg.subject = "Authorisation required for Distributor Initiated " & trantype & " Transaction – Ref " & appno
            End If


            objMsg.htmlBody = smessage.ToString


            ' Only a non-blank path is attached; CDO reads the file when AddAttachment runs.
            If Not attachment.Trim = "" Then

                objMsg.AddAttachment(attachment)
            End If

            ' Send runs synchronously, so any SMTP or attachment failure surfaces here as an
            ' exception and goes to the Catch.
            objMsg.Send()
            objMsg = Nothing


        Catch ex As Exception
            ' Failures are logged with their message and source under SendConfMail for this
            ' userid. The function returns mesg whether or not the send succeeded.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "SendConfMail", userid)
        End Try

        Return mesg

    End Function



    
End Class
