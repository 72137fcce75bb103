Imports System.Data
Imports System.IO
Imports System.Collections.Generic
Imports System.Text
Imports Newtonsoft.Json

''' <summary>
''' Code-behind page for a pipe-delimited "msg" response. It logs the raw text, checks it, shows
''' either a success panel or a failure panel, and records the outcome through GetData.
''' </summary>
Public Class EnachResponse_new
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Data-access helper shared by both methods. It does the mandate lookup, writes the response
    ''' log and logs exceptions.
    ''' </summary>
    Dim obj1 As New GetData
    Dim objDecode As New EncodingDecoding

    ''' <summary>
    ''' Hides all three panels, reads "msg", splits it on "|" and reads fields by zero-based index.
    ''' Field 14 chooses success or failure, and the result is logged both ways. Example: field 1
    ''' "R1", field 14 "0300" that passes the check, and field 15 "U1" show "R1(UMRN NO : U1)" on
    ''' the success panel.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Ref_ID As String = ""
        Dim UniqueRefNo As String = ""
        Dim msg_Req As String = ""
        Dim UmrnRefNo As String = ""

        Dim dtset As DataSet


        Try

            ' All panels start hidden so that only the branch taken below makes one visible by
            ' setting its display style.
            divSucess.Style.Add("display", "none")
            divDetails.Style.Add("display", "none")
            divFailure.Style.Add("display", "none")
            ' Request("msg") searches the query string, form, cookies and server variables. If
            ' "msg" is absent, ToString throws, and the catch shows the failure panel with an
            ' empty reference.
            msg_Req = Request("msg").ToString
            ' The raw message goes to a file log before any parsing, so messages that later fail
            ' to parse are still kept. The date string is converted back to a DateTime by the
            ' parameter type.
            WriteLog_WithRef_webhook("11", msg_Req, msg_Req, Now.Date.ToString, "", "")
            ' UniqueRefNo is set only when field 14 is non-empty and SHASample accepts the whole
            ' message; AndAlso skips the check on an empty field. A message with fewer than 15
            ' fields throws IndexOutOfRangeException here.
            If msg_Req.Split("|")(14) <> "" AndAlso New SHASample().IsGenuineEnachResponse(msg_Req) Then
                UniqueRefNo = msg_Req.Split("|")(14)
            End If

            If msg_Req.Split("|")(1) <> "" Then
                Ref_ID = msg_Req.Split("|")(1)
            End If
            ' The guard tests field 1, not field 15. A message with an empty field 1 therefore
            ' leaves UmrnRefNo empty even if field 15 has a value.
            If msg_Req.Split("|")(1) <> "" Then
                UmrnRefNo = msg_Req.Split("|")(15)
            End If

            dtset = New Data.DataSet

            ' Only the exact code "0300" counts as success. Any other value, including the empty
            ' string left by a failed check, falls to the failure branch.
            If UniqueRefNo = "0300" Then
                divSucess.Style.Add("display", "true")
                divFailure.Style.Add("display", "none")
                divDetails.Style.Add("display", "none")
                lblReferNo.InnerText = Ref_ID + "(UMRN NO : " + UmrnRefNo + ")"

                ' On success, the stored mandate data is fetched by Ref_ID alone, with an empty
                ' first argument.
                dtset = obj1.fun_getEmandatedata("", Ref_ID)
            Else
                divSucess.Style.Add("display", "none")
                divFailure.Style.Add("display", "true")
                divDetails.Style.Add("display", "none")
                ' The failure text comes from field 24, so a message with fewer than 25 fields
                ' throws here. The catch then shows the failure panel with Ref_ID.
                lblError.InnerText = msg_Req.Split("|")(24)
                lblRefNo.InnerText = Ref_ID
            End If
            ' Each response that parses this far is recorded with its reference and status code,
            ' whatever the outcome. It is then written to a second, separately named file log.
            obj1.Emandate_BilldeskLog("", "", msg_Req, "", "", Ref_ID, UniqueRefNo)
            WriteLog_WithRef_webhook("11", msg_Req, msg_Req, Now.Date.ToString, "", "")
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString, "Pageload EnachResponse", msg_Req)
            ' If the status was already "0300", the success panel set above stays visible even
            ' though an exception occurred later.
            If UniqueRefNo <> "0300" Then
                divFailure.Style.Add("display", "true")
                lblRefNo.InnerText = Ref_ID
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes one labelled block per call to a new file under LogFileBilldesk in the application
    ''' base folder, creating the folder first. The DateTime argument appears as "Other Info", while
    ''' "Error Date" uses the current time.
    ''' </summary>
    Public Sub WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ErrIn As String, ByVal callid As String)
        If Not System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory + "\LogFileBilldesk") Then
            System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "\LogFileBilldesk")
        End If
        ' The file name joins a 12-hour timestamp with no AM/PM marker and a 32-character hex
        ' GUID. For example, 09:15:00 and 21:15:00 on the same day give the same stamp, and the
        ' GUID keeps the two names apart.
        Dim log As System.IO.StreamWriter = System.IO.File.AppendText(AppDomain.CurrentDomain.BaseDirectory + "\\LogFileBilldesk\\ErrorFile" + DateTime.Now.ToString("ddMMMyyyyhhmmss") + "_" + System.Guid.NewGuid().ToString("N") + ".log")
        Dim logString As StringBuilder = New StringBuilder("")
        logString.Append("Error Date      :" & vbTab & Now & vbNewLine)
        logString.Append("Module          :DATALAYER" & vbNewLine)
        logString.Append("User Reqrefno   :" & Reqrefno & vbNewLine)
        logString.Append("User Info       :" & ErrDesc & vbNewLine)
        logString.Append("Error Desc      :" & ErrSrc & vbNewLine)
        logString.Append("Other Info      :" & DateTime & vbNewLine)
        logString.Append("Error In        :" & ErrIn & vbNewLine)
        logString.Append("Parameter Info  :" & callid & vbNewLine)
        logString.Append("*********************************************************************")
        ' The whole block is written with one WriteLine and the file is closed straight away, so
        ' each file holds exactly one entry.
        log.WriteLine(logString.ToString)
        log.Close()
        If log Is Nothing Then
            log.Close()
            log = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds an HTML confirmation from the first row of dsgetdata.Tables(1) and sends it through a
    ''' late-bound CDO.Message set up from appSettings. It returns a status string. With fewer than
    ''' two tables or no row, the exception is logged and the status is returned as it stands.
    ''' </summary>
    Function eNachRegistrationConfirmationMailToInvestor(ByVal dsgetdata As DataSet, ByVal attachment As String) As String
        Dim Nom_name As String, Custfirstname As String, Custmiddlename As String, Custlastname As String, Off_Custname As String
        Dim strMailStatus As String, strMsg As String
        Dim sb As New System.Text.StringBuilder
        Dim chkValue As String, strMfscode As String, strPrisaVoSpcode As String, Cust_email As String
        Dim strrandomNo As String, strMailBody As String, strInvmailoption As String, IsActive As String
        Dim mail_SMTPmailServer As New System.Net.Mail.SmtpClient, mail_message As New System.Net.Mail.MailMessage
        Dim mail_Attachment As System.Net.Mail.Attachment
        Dim frmEmailid As String, Switch_from_email As String, frmEmailid_secondary As String, bccmail As String, smtpPassword As String, smtpserver As String, smtpserverport As String, sendusing As String, SendEmail_status As String
        Dim mail_message_bcc As System.Net.Mail.MailAddress
        Dim smtpuserName As String, smtpauthenticate As String, Cust_email_send_primary As String = System.Web.HttpUtility.UrlDecode(Cust_email_send_primary), Cust_email_send_secondary As String
        Dim IHNOSubject1 As String = ""
        Dim IHNOSubject2 As String = ""
        Dim Amccode As String, pek As String, fedbankcode As String, Tookens As String, iquemsdextlr As String, registration_ihNo As String
        Dim TxnAmount As String, TxnDate As String, StartDate As String, EndDate As String, CustId As String, sipamount As String, Cons_accno As String, Cons_bankname As String, Cons_MICRcode As String
        Dim Amcscheme As String, pan As String = "", emailinvg_coripoaddress As String, emailinvg_coripoaddress_corraddress As String, emailinvg_invbankname As String, emailinvg_invbankacno As String
        Dim emailinvg_accountType As String, emailinvg_nameofholder As String, UmrnNo As String, Min_Amt As String
        Dim schemeInvestmentType As String, IHNo As String
        Dim bankname As String, ddlmode As String
        Dim obj As Object, schemeMinAmount As String
        Try

            frmEmailid = "noreply@mailer.example"
            ' Each AppSettings(...).ToString throws when its key is missing, which skips the send
            ' and goes to the catch.
            smtpserver = System.Configuration.ConfigurationManager.AppSettings("Server").ToString
            smtpuserName = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString
            smtpPassword = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString
            smtpserverport = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString
            sendusing = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString
            smtpauthenticate = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Switch_from_email = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString
            bccmail = System.Configuration.ConfigurationManager.AppSettings("LinkMailBCC").ToString
            Off_Custname = If(dsgetdata.Tables(1).Rows(0)("en_customername").ToString() <> "", dsgetdata.Tables(1).Rows(0)("en_customername").ToString(), "")
            pan = dsgetdata.Tables(1).Rows(0)("en_pan").ToString()
            fedbankcode = dsgetdata.Tables(1).Rows(0)("en_BankId").ToString()
            registration_ihNo = dsgetdata.Tables(1).Rows(0)("en_Accountnumber").ToString
            StartDate = dsgetdata.Tables(1).Rows(0)("en_StartDate").ToString
            EndDate = dsgetdata.Tables(1).Rows(0)("en_EndDate").ToString
            TxnAmount = dsgetdata.Tables(1).Rows(0)("en_TxnAmount").ToString()
            UmrnNo = dsgetdata.Tables(1).Rows(0)("en_umrn").ToString()
            IHNo = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            ' en_entdt is parsed in the current culture and reformatted with the invariant culture
            ' in 12-hour form, so 13:05:09 becomes "01:05:09 PM". A value that cannot be parsed
            ' throws into the catch.
            TxnDate = (Date.Parse(dsgetdata.Tables(1).Rows(0)("en_entdt").ToString().Trim)).ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            Cust_email_send_primary = dsgetdata.Tables(1).Rows(0)("en_email").ToString()

            CustId = dsgetdata.Tables(1).Rows(0)("en_contact").ToString()
            ' The greeting falls back to "Investor" when the stored customer name is empty.
            If Off_Custname <> "" Then
                sb.Append("<html><br>Dear <b>" & Off_Custname & " ,</b>")
            Else
                sb.Append("<html><br>Dear <b>Investor</b>")
            End If
            sb.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>We would like to inform you that your eNACH registration done successfully at your bank. You can now start investing using eNACH.</style></span></b>")
            sb.Append("<br/>")
            sb.Append("<br/>")

            sb.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Please quote the below Paymode Type for all future transactions in below List of fund houses using eNACH.</style></span></b>")


            ' Table rows take the row's columns as they are. The bank row shows en_BankId and the
            ' account row shows en_Accountnumber.
            sb.Append("<table width='65%' border='1'>")

            sb.Append("<tr><td>Investor Name</td><td>" & Off_Custname & "</td></tr>")
            sb.Append("<tr><td>PAN Number</td><td>" & pan & "</td></tr>")
            sb.Append("<tr><td>Bank Name</td><td>" & fedbankcode & "</td></tr>")
            sb.Append("<tr><td>Bank A.C No</td><td>" & registration_ihNo & "</td></tr>")
            sb.Append("<tr><td>eNACH Start Date</td><td>" & StartDate & "</td></tr>")
            sb.Append("<tr><td>eNACH End Date</td><td>" & EndDate & "</td></tr>")
            sb.Append("<tr><td>Mobile Number</td><td>" & CustId & "</td></tr>")
            sb.Append("<tr><td>Transaction Limit Amount</td><td>" & TxnAmount & "</td></tr>")
            sb.Append("<tr><td>UMRN No</td><td>" & UmrnNo & "</td></tr>")
            sb.Append("<tr><td>Pay Mode Type</td><td>" & "eNACH" & "</td></tr></table>")

            sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>For any further assistance please get in touch your Distributor" & frmEmailid_secondary & ".</span> ")
            sb.Append("<br>&nbsp;")
            sb.Append("<br>Regards,")
            sb.Append("<br> NorvaNix Distributor Services")
            sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at " & " " & Switch_from_email & " " & "for further assistance.</span> ")
            sb.Append("</body></html>")

            ' CreateObject needs late binding and the CDO COM component registered on the server.
            ' Members such as Configuration and Send are resolved at run time.
            obj = CreateObject("CDO.Message")

            ' Configuration fields are keyed by CDO schema URIs, and Update commits them before
            ' the message is sent.
            With obj.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpuserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With


            ' Adds a custom X-APIHEADER header that joins a fixed prefix with the account number
            ' and en_ihno from the row.
            With obj.Fields
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" + chkValue + "_" + registration_ihNo + "_" + IHNo
                .Update()
            End With
            obj.From = Switch_from_email
            obj.To = Cust_email_send_primary
            obj.bcc = bccmail
            ' The subject suffix is filled only when the en_ihno column exists; otherwise the
            ' subject ends in "Ref " with nothing after it. IHNOSubject2 is filled the same way
            ' but not used in the subject.
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                IHNOSubject1 = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                IHNOSubject2 = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
            End If
            obj.subject = "Enach – Ref " + IHNOSubject1
            obj.htmlBody = sb.ToString
            obj.Send()
            ' The status is read from mail_message, a System.Net.Mail message separate from the
            ' CDO object. Its DeliveryNotificationOptions enum converts to a number string, and
            ' the default, None, gives "0".
            SendEmail_status = mail_message.DeliveryNotificationOptions
            strMailStatus = SendEmail_status
            ' On status "0" the tables are renamed: "Dtinformation" and, when a second table
            ' exists, "DtData".
            If SendEmail_status = "0" Then
                If (dsgetdata.Tables.Count > 1) Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"


                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"

                End If
            Else

            End If
            obj = Nothing
        Catch ex As Exception
            ' Exceptions from any step, including the send, are logged under "send_InvMail_enach"
            ' and are not rethrown to the caller.
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "send_InvMail_enach", "")
        End Try
        Return strMailStatus
    End Function
End Class
