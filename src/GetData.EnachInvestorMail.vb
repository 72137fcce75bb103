' Builds an HTML email that asks an investor to review and authorise an eNACH one-time mandate
' registration, then sends it through a late-bound CDO.Message. The method reads every value from
' the first row of the dataset's second table, and the flag invdistflag (plus Fund for one
' greeting) picks the greeting, the detail rows, the footer, the sender, the subject and a
' tracking header. SMTP settings, sender addresses and the BCC list come from AppSettings.
' Ktrack_SaveLinkLog records an "Initiated to Investor" entry before sending and a sent or failed
' entry after it, and the returned status string matches that last log entry.
Imports System.IO
Imports System.Web
Imports System.Web.HttpContext
Imports System.Configuration
Imports System.Globalization
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net
Imports System.Xml.XPath
Imports System.Net.Mail
Imports System.Data
Imports System.Data.SqlClient
Imports iTextSharp
Imports iTextSharp.text

Partial Public Class GetData

    ''' <summary>
    ''' Needs dsgetdata to hold at least two tables, with at least one row in Tables(1). invdistflag
    ''' is compared upper-cased: "G" gives the RM wording, "M" gives the fund-house wording and the
    ''' longer detail table, and "A" or "W" adds an ARN row. Fund "117" also selects the fund-house
    ''' greeting. The method returns either "Sent to Investor" or "MailSent Failed to Investor" and
    ''' does not let exceptions escape.
    ''' </summary>
    Public Function send_InvMail_New_enach(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, ByVal pangno As String, ByVal Os As String, ByVal Fund As String, ByVal invdistflag As String) As String
        Dim path As String
        Dim Tr_Ref_no As String
        Dim distributorname As String
        Dim frmDate As String
        Dim toDate As String
        Dim txnAmount As String
        Dim arncode As String
        Dim euincode As String
        Dim bodyBuilder = New System.Text.StringBuilder()
        Dim smtp As New System.Net.Mail.SmtpClient
        Dim mail = New System.Net.Mail.MailMessage
        Dim strinvname As String
        Dim strcontact As String
        Dim strmailid As String
        Dim strpan As String
        Dim strholding As String
        Dim strtransactiondate As String
        Dim strifsccode As String
        Dim strfolio As String
        Dim strbankname As String
        Dim strbankvale As String
        Dim strrmname As String
        Dim strrmvalue As String
        Dim strbranchadress As String
        Dim strbankplace As String
        Dim straddress As String
        strmailid = System.Web.HttpUtility.UrlDecode(strmailid)
        Dim RefNo As String = ""
        Dim mandateid As String = ""
        Dim mobile As String
        Dim dspannumber As String = ""
        Dim banktranid As String
        Dim tridintial As String
        Dim Tr_type As String
        Dim Tr_date As String
        Dim strtxnReamrks As String
        Dim FolioNo As String
        Dim Maxamt As String
        Dim status As String
        Dim RegId As String
        Dim txnId As String
        Dim startdate As String
        Dim enddate As String
        Dim Remarks As String
        Dim enach_startdate As String
        Dim enach_enddate As String
        Dim enach_maxamount As String
        Dim enach_rmname As String
        Dim enach_rmvalue As String
        Dim fromemail_miraedistributor As String
        Dim bccTaltevia As String
        Dim TalteVia_footer As String

        ' Any failure from here on is caught below and turned into the failure status. That
        ' includes a missing setting, a missing required column, an unparsable date or a COM
        ' error.
        Try
            bccTaltevia = "pinsdesk@mailer.example"
            ' AppSettings.Get returns Nothing for an absent key, so ToString then throws a
            ' NullReferenceException and control goes straight to the Catch block.
            Dim Server As String = ConfigurationManager.AppSettings.Get("Server").ToString()
            Dim smtpUserName As String = ConfigurationManager.AppSettings.Get("smtpUserName").ToString()
            Dim smtpPassword As String = ConfigurationManager.AppSettings.Get("smtpPassword").ToString()
            Dim smtpserverport As String = ConfigurationManager.AppSettings.Get("smtpserverport").ToString()
            Dim sendusing As String = ConfigurationManager.AppSettings.Get("sendusing").ToString()
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings.Get("smtpauthenticate").ToString()
            Dim fromEmailid As String = ConfigurationManager.AppSettings.Get("frmEmailid").ToString()
            fromemail_miraedistributor = ConfigurationManager.AppSettings.Get("fromEmailid_Miraedistributor").ToString()
            TalteVia_footer = ConfigurationManager.AppSettings.Get("TalteviaBccMailids").ToString()
            ' This one setting is used twice for the "G" flag: as the From address and as the help
            ' address in the body footer.
            Dim KBOLTGO_divname = ConfigurationManager.AppSettings.Get("frmEmailid_NEW_distributorKboltgo").ToString()


            Dim emlbrokername As String
            enach_rmname = ""

            ' Only row 0 is read. The columns read without a Contains check (en_customername,
            ' en_ihno, en_entdt, en_acno, en_email, en_contact, en_pan) must exist, or Item throws
            ' an ArgumentException. A DBNull cell becomes "" through ToString.
            strinvname = If(dsgetdata.Tables(1).Rows(0).Item("en_customername").ToString() <> "", dsgetdata.Tables(1).Rows(0).Item("en_customername").ToString(), "")
            Tr_Ref_no = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString()
            ' Date.Parse reads the stored value with the current culture. It is then rewritten as
            ' day-month-year with a 12-hour clock and an AM/PM marker, using the invariant
            ' culture. A blank value makes Parse throw, which ends in the failure path.
            Tr_date = Date.Parse(dsgetdata.Tables(1).Rows(0).Item("en_entdt").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            FolioNo = dsgetdata.Tables(1).Rows(0).Item("en_acno").ToString()
            strmailid = dsgetdata.Tables(1).Rows(0).Item("en_email").ToString()
            mobile = dsgetdata.Tables(1).Rows(0).Item("en_contact").ToString()
            dspannumber = dsgetdata.Tables(1).Rows(0).Item("en_pan").ToString()


            ' The columns from here on are optional. When one is absent, its variable stays
            ' Nothing, and VB string comparisons such as distributorname <> "" treat Nothing the
            ' same as an empty string.
            If dsgetdata.Tables(1).Columns.Contains("en_arncode") = True Then
                arncode = dsgetdata.Tables(1).Rows(0).Item("en_arncode").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_euincode") = True Then
                euincode = dsgetdata.Tables(1).Rows(0).Item("en_euincode").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("agent_name") = True Then
                distributorname = dsgetdata.Tables(1).Rows(0).Item("agent_name").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("agentemail") = True Then
                emlbrokername = dsgetdata.Tables(1).Rows(0).Item("agentemail").ToString()
            End If

            If dsgetdata.Tables(1).Columns.Contains("en_StartDate") = True Then
                enach_startdate = dsgetdata.Tables(1).Rows(0).Item("en_StartDate").ToString()
            End If

            If dsgetdata.Tables(1).Columns.Contains("en_EndDate") = True Then
                enach_enddate = dsgetdata.Tables(1).Rows(0).Item("en_EndDate").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_TxnAmount") = True Then
                enach_maxamount = dsgetdata.Tables(1).Rows(0).Item("en_TxnAmount").ToString()
            End If

            If dsgetdata.Tables(1).Columns.Contains("rmname") = True Then
                enach_rmname = dsgetdata.Tables(1).Rows(0).Item("rmname").ToString()
            End If

            ' Each data value placed in the body goes through HtmlEncode, so a name containing <
            ' or & shows as text instead of breaking the markup.
            If strinvname <> "" Then
                bodyBuilder.Append("<html><body><table width='85%' >" & "<tr><td>Dear <b>" & HttpUtility.HtmlEncode(strinvname) & " ,</b></td></tr>")
            Else
                bodyBuilder.Append("<html><body><table width='85%' >" & "<tr><td>Dear <b>Investor ,</b></td></tr>")
            End If


            bodyBuilder.Append("<tr><td>&nbsp;</td></tr>")
            bodyBuilder.Append("<tr><td><br></td></tr>")

            ' The greeting is chosen in this order: "G" first, then Fund "117" or flag "M", then
            ' the generic distributor greeting. For example, a flag of "m" with Fund "200" still
            ' gets the fund-house greeting, because of ToUpper.
            If invdistflag.ToUpper() = "G" Then
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix KBOLT GO Team!</span> </td></tr>")
                bodyBuilder.Append("<tr><td>&nbsp;</td></tr>")
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix's KBOLT GO App to initiate a eNACH registration.</span></td></tr>")

            Else
                If Fund = "117" Or invdistflag.ToUpper() = "M" Then
                    bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings From Taltevia Asset Mutual Fund!!</span> </td></tr>")
                    bodyBuilder.Append("<tr><td>&nbsp;</td></tr>")
                    bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Distributor has initiated eNACH registration in your investment account.</span></td></tr>")
                Else
                    bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix Distributor Services Team!</span> </td></tr>")
                    bodyBuilder.Append("<tr><td>&nbsp;</td></tr>")
                    bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Distributor has initiated eNACH registration in your investment account.</span></td></tr>")

                End If
            End If

            bodyBuilder.Append("<tr><td>&nbsp;</td></tr>")

            If invdistflag.ToUpper() = "G" Then
                ' An RM name of "deliveryOption" gives "RM-deliveryOption". An empty name leaves just "RM".
                Dim RmNm As String = "RM"
                If enach_rmname <> "" Then
                    RmNm = RmNm + "-" + enach_rmname
                End If
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'><b>We request you to review and take necessary authorization action to complete the resgistration by clicking the ‘Proceed’ link at the below. Please note that the link would be active for 24 hours, post which please reach out to your " & HttpUtility.HtmlEncode(RmNm) & " for reinitiating the resgistration.</b></span></td></tr>")
            Else
                ' A missing agent_name column or an empty agent name both fall back to the phrase
                ' "your distributor" inside the reach-out sentence.
                Dim distyname As String = ""
                If distributorname <> "" Then
                    distyname = distributorname
                Else
                    distyname = "your distributor"
                End If
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'><b>We request you to review and take necessary authorization action to complete the resgistration by clicking the ‘Proceed’ link at the below. Please note that the link would be active for 24 hours, post which please reach out to " & HttpUtility.HtmlEncode(distyname) & " for reinitiating the resgistration.</b></span></td></tr>")
            End If


            ' For flag "G", an RM Name row is appended whatever the ARN code and distributor name
            ' are. For any other flag, no RM row is added.
            If invdistflag.ToUpper() = "G" And arncode = "000000-0" And distributorname = "DIRECT" Then
                bodyBuilder.Append("<tr><td>RM Name</td><td>" & HttpUtility.HtmlEncode(enach_rmname) & "</td></tr>")
            Else
                If invdistflag.ToUpper() = "G" Then
                    bodyBuilder.Append("<tr><td>RM Name</td><td>" & HttpUtility.HtmlEncode(enach_rmname) & "</td></tr>")
                End If
            End If

            ' An ARN Code row is added only for "A" or "W". For those flags, arncode is Nothing
            ' when the en_arncode column is absent, and HtmlEncode then yields an empty cell.
            If invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then
                bodyBuilder.Append("<tr><td>ARN Code</td><td>" & HttpUtility.HtmlEncode(arncode) & "</td></tr>")
            End If


            ' Flag "M" gets the full bordered table, which adds folio, maximum amount, distributor
            ' and the start and end dates. Every other flag gets the shorter table. Both tables
            ' end with the investor's email address as the contact detail.
            If invdistflag.ToUpper() = "M" Then
                bodyBuilder.Append("<tr><td >&nbsp;</td></tr>")
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the initiated eNACH registration:</span></td></tr>")
                bodyBuilder.Append("<table border='1'><tr><td>Registration Reference Number</td><td>" & HttpUtility.HtmlEncode(Tr_Ref_no) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Folio Number</td><td>" & HttpUtility.HtmlEncode(FolioNo) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Registration Initiated On</td><td>" & HttpUtility.HtmlEncode(Tr_date) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Maximum Amount</td><td>Rs." & HttpUtility.HtmlEncode(enach_maxamount) & " /-</td></tr>")
                bodyBuilder.Append("<tr><td>Investor Name</td><td>" & HttpUtility.HtmlEncode(strinvname) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Distributor Name</td><td>" & HttpUtility.HtmlEncode(distributorname) & "</td></tr>")
                bodyBuilder.Append("<tr><td>PAN Number</td><td>" & HttpUtility.HtmlEncode(dspannumber) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Start Date</td><td>" & HttpUtility.HtmlEncode(enach_startdate) & " </td></tr>")
                bodyBuilder.Append("<tr><td>End Date</td><td>" & HttpUtility.HtmlEncode(enach_enddate) & " </td></tr>")
                bodyBuilder.Append("<tr><td>Registration Type</td><td>eNACH' (OTM – One Time Mandate) Registration</td></tr>")
                bodyBuilder.Append("<tr><td>Investor Contact Details</td><td>" & HttpUtility.HtmlEncode(strmailid) & "</td></tr></table>")
            Else
                bodyBuilder.Append("<tr><td >&nbsp;</td></tr>")
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the initiated eNACH registration:</span></td></tr>")
                bodyBuilder.Append("<table border='1'><tr><td>Registration Reference Number</td><td>" & HttpUtility.HtmlEncode(Tr_Ref_no) & "</td></tr>")

                bodyBuilder.Append("<tr><td>Registration Initiated On</td><td>" & HttpUtility.HtmlEncode(Tr_date) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Investor Name</td><td>" & HttpUtility.HtmlEncode(strinvname) & "</td></tr>")
                bodyBuilder.Append("<tr><td>PAN Number</td><td>" & HttpUtility.HtmlEncode(dspannumber) & "</td></tr>")
                bodyBuilder.Append("<tr><td>Registration Type</td><td>eNACH' (OTM – One Time Mandate) Registration</td></tr>")
                bodyBuilder.Append("<tr><td>Investor Contact Details</td><td>" & HttpUtility.HtmlEncode(strmailid) & "</td></tr></table>")
            End If


            ' For flag "G", the Proceed button, the sign-off and the help line sit inside their
            ' own table. The help line shows the configured KBOLT GO address.
            If invdistflag.ToUpper() = "G" Then
                bodyBuilder.Append("<table><tr><td><br><span style='font-family:trebuchet ms;font-size: 10px'>Request you to review the proposed eNACH registration details before authorising the same, Click on Proceed button below to view complete Registration details. </span></td></tr>")
                bodyBuilder.Append("<tr><td><br>&nbsp;</td></tr>")
                ' HtmlEncode turns the single quote into an entity, so the URL cannot end the
                ' single-quoted href early. An ampersand becomes &amp;, which mail clients decode
                ' back in the link.
                bodyBuilder.Append("<tr><td><a style='display: block; width: 115px; height: 25px; background: #4E9CAF; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlEncode(url) & "'>Proceed</a></td></tr>")
                bodyBuilder.Append("<tr><td>&nbsp;</td></tr>")
                bodyBuilder.Append("<tr><td>Regards,</td></tr>")
                bodyBuilder.Append("<tr><td>KBOLT GO Team</td></tr>")
                bodyBuilder.Append("<tr><td><span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & KBOLTGO_divname & " for further assistance.</span> </td></tr></table>")
                bodyBuilder.Append("</body></html>")

            Else
                ' For every flag other than "G", the review text, the Proceed button and a fixed
                ' help address are written as plain line-broken HTML instead of table rows.
                bodyBuilder.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Request you to review the proposed eNACH registration details before authorising the same, Click on Proceed button below to view complete Registration details.</span> ")
                bodyBuilder.Append("<br>&nbsp;")
                bodyBuilder.Append("<br><a style='display: block; width: 115px; height: 25px; background: #4E9CAF; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlEncode(url) & "'>Proceed</a>")
                bodyBuilder.Append("<br>&nbsp;")
                bodyBuilder.Append("<br>Warm Regards,")
                bodyBuilder.Append("<br> Team-Investor Relations")
                bodyBuilder.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  care@fundhouse.example  for further assistance.</span> ")
                bodyBuilder.Append("</body></html>")

            End If

            ' CreateObject binds to the COM class at run time, so every member used below is
            ' resolved late. If CDO is not registered on the host, this line throws and the mail
            ' is logged as failed.
            Dim iMsg As Object = CreateObject("CDO.Message")

            ' These CDO configuration fields carry the SMTP host, port, send method and
            ' credentials from AppSettings. The Update call commits them, and without it the
            ' message would not use these values.
            With iMsg.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Server
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With

            'Customize email settings
            Dim objFlds As Object = iMsg.Fields
            ' The custom header joins a prefix, txnId, the folio and the reference with
            ' underscores, for example "enach_invmail_<txnId>_<folio>_<ref>". Flag "G" adds the
            ' prefix "KboltGo_" in front of this.
            If invdistflag.ToUpper() = "G" Then
                objFlds.Item("urn:schemas:mailheader:X-APIHEADER") = "KboltGo_enach_invmail_" + txnId + "_" + FolioNo + "_" + Tr_Ref_no
            Else
                objFlds.Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" + txnId + "_" + FolioNo + "_" + Tr_Ref_no
            End If

            ' The header change is committed before the field collection is released, so it is
            ' part of the message when it is sent.
            objFlds.Update()
            objFlds = Nothing

            ' The sender follows the same split as the body: the KBOLT GO address for "G", and the
            ' distributor mailbox setting for every other flag.
            If invdistflag.ToUpper() = "G" Then
                iMsg.From = KBOLTGO_divname
            Else
                iMsg.From = fromemail_miraedistributor
            End If

            iMsg.To = strmailid
            ' BCC comes from the TalteviaBccMailids setting. A missing setting throws a
            ' NullReferenceException on ToString before anything is sent.
            iMsg.bcc = TalteVia_footer

            ' RefNo and mandateid both hold the en_ihno value. They serve as the keys in every
            ' Ktrack_SaveLinkLog call and as the suffix of the subject.
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") = True Then
                RefNo = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString()
            End If

            If dsgetdata.Tables(1).Columns.Contains("en_ihno") = True Then
                mandateid = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString()
            End If
            ' For example, reference "R9" with flag "G" gives the subject "RM Initiated eNACH
            ' Registration – Ref R9". Other flags say "Distributor" instead of "RM".
            If invdistflag.ToUpper() = "G" Then
                iMsg.subject = "RM Initiated eNACH Registration – Ref " & RefNo
            Else
                iMsg.subject = "Distributor Initiated eNACH Registration – Ref " & RefNo
            End If

            iMsg.htmlBody = bodyBuilder.ToString()
            ' The attempt is logged before Send is called. If Send throws, the log therefore holds
            ' both this entry and the failure entry written in the Catch block.
            Ktrack_SaveLinkLog(mandateid, RefNo, Fund, userid, url, strrmname, "", "Initiated to Investor", strmailid, "")
            iMsg.Send()
            ' The status is taken from the separate MailMessage object, not from iMsg. CStr turns
            ' the enum into its numeric text, and "0" stands for DeliveryNotificationOptions.None.
            Dim deliveryOption As String = CStr(mail.DeliveryNotificationOptions)


            ' On success the tables are renamed to Dtinformation and DtData. DataSet is a
            ' reference type, so the caller sees the new names even though the parameter is passed
            ' ByVal.
            If deliveryOption = "0" Then
                Ktrack_SaveLinkLog(mandateid, RefNo, Fund, userid, url, strrmname, "", "Sent to Investor", strmailid, "")
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If


            Else
                Ktrack_SaveLinkLog(mandateid, RefNo, Fund, userid, url, strrmname, "", "MailSent Failed to Investor", strmailid, "")
            End If

            iMsg = Nothing
            ' The returned text is the same as the status written by the last Ktrack_SaveLinkLog
            ' call in the branch above, so callers can compare against these two strings.
            Return If(deliveryOption = "0", "Sent to Investor", "MailSent Failed to Investor")
        Catch ex As Exception
            ' RefNo and mandateid are still "" if the exception came before they were read, so the
            ' failure log entry then has empty keys. WriteLog receives the exception message, its
            ' source, the current time and a fixed tag.
            Ktrack_SaveLinkLog(mandateid, RefNo, Fund, userid, url, strrmname, "", "MailSent Failed to Investor", strmailid, "")
            WriteLog(ex.Message, ex.Source, System.DateTime.Now.ToString(), "send_InvMail_enach", "")
            Return "MailSent Failed to Investor"
        End Try

    End Function

End Class
