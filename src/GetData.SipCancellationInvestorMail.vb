' Builds and sends an HTML email that asks an investor to authorise an STP, SWP or SIP
' cancellation their distributor started. It reads every field from the first row of the DataSet's
' second table and turns the trtype code into a readable label. It then writes the body with
' HtmlEncode-escaped values and sends it through a late-bound CDO.Message whose SMTP settings come
' from appSettings. Progress is logged through Ktrack_SaveLinkLog before and after the send. The
' invdistflag parameter picks between two brandings, and the returned string says whether the send
' is treated as successful.
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.ServiceModel
Imports System.Text
Imports System.Web
Imports System.Security.Cryptography
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Mail
Imports System.Globalization
Imports System.Configuration
Imports System.Web.HttpUtility
Imports Newtonsoft.Json
Imports System.Resources
Imports iTextSharp
Imports Microsoft.Reporting.WebForms


Imports ValneTia.SIPPayment
Imports CLMF.CamsDownload

Partial Public Class GetData

    ''' <summary>
    ''' Only dsgetdata, userid, url, Fund and invdistflag feed the body, headers or logs. The url
    ''' becomes the Proceed link, and userid and Fund go only to Ktrack_SaveLinkLog. The result is
    ''' either "Sent to Investor" or the failure text the method starts with. Failures are reported
    ''' through that string and the logs, never as an exception to the caller.
    ''' </summary>
    Public Function sendSipCancellation_InvMail_New(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, ByVal pangno As String, ByVal Os As String, ByVal Fund As String, ByVal invdistflag As String) As String
        Dim folionumber As String
        Dim distname As String
        Dim ARNcode As String
        Dim emailid As String
        Dim mobileno As String
        Dim ihno As String
        Dim seriesamount As String
        Dim frequency As String
        Dim fundschemename As String
        Dim dateofPayment As String
        Dim options As String
        Dim taxpayerName As String
        Dim taxpayer As String
        Dim schemename As String
        Dim fromschemename As String
        Dim urnnumber As String
        Dim fromdateVal As String
        Dim todateVal As String
        Dim tschemename As String
        Dim toption As String
        Dim fundplanname As String
        Dim fromplanname As String
        Dim tfundplanname As String
        Dim strbody As New Text.StringBuilder
        Dim objSmtpCl As New SmtpClient
        Dim objmail As New MailMessage
        emailid = HttpUtility.UrlDecode(emailid)
        Dim appno As String = ""
        Dim trxnihno As String = ""
        Dim msgbody As String = ""
        ' This failure text is the default result. It changes only on the success branch after
        ' Send, so any exception or non-"0" return code leaves the method returning it.
        Dim mailStatus As String = "MailSent Failed to Investor"
        Try

            Dim frmEmailid_Taltevia As String
            Dim frmEmailBcc As String
            Dim frmEmailid_distributor As String

            ' Each setting except TalteviaBccMailids is read with ToString. A missing key therefore
            ' throws NullReferenceException, which the catch logs as a failed mail.
            Dim Host As String = ConfigurationManager.AppSettings("Server").ToString()
            Dim UserName_Smtp As String = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim Password_Smpt As String = ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim Port_Smpt As String = ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            frmEmailid_distributor = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            frmEmailBcc = ConfigurationManager.AppSettings("LinkMailBCC").ToString()
            frmEmailid_Taltevia = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()


            ' Every field is read from Rows(0) of Tables(1), so the DataSet must hold at least two
            ' tables and that table at least one row. Columns read here without a Contains check
            ' are required, and a missing one throws. The catch block turns that into a logged
            ' failure.
            taxpayerName = If(dsgetdata.Tables(1).Rows(0)("lname").ToString() <> "", dsgetdata.Tables(1).Rows(0)("lname").ToString(), "")
            ihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            ' The date text is parsed with DateTime.Parse under the current culture and then shown
            ' in invariant 12-hour form. For example, a time of 14:05:09 is shown as "02:05:09 PM"
            ' after the dd-MM-yyyy part. Text that cannot be parsed throws FormatException, and
            ' the catch handles it.
            dateofPayment = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("entdate").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)

            distname = dsgetdata.Tables(1).Rows(0)("Aname").ToString()
            ARNcode = dsgetdata.Tables(1).Rows(0)("dd_agent").ToString()
            folionumber = dsgetdata.Tables(1).Rows(0)("acno").ToString()
            taxpayer = dsgetdata.Tables(1).Rows(0)("trtype").ToString()
            ' The matching is case-insensitive and rewrites taxpayer from the code to its label.
            ' That is why later tests check both the code and the label. A trtype outside these
            ' three codes is kept as it stands, and none of the type-specific checks below will
            ' match it.
            If taxpayer.ToUpper = "STPC" Then
                taxpayer = "STP Cancellation"
            ElseIf taxpayer.ToUpper = "SWPC" Then
                taxpayer = "SWP Cancellation"
            ElseIf taxpayer.ToUpper = "SIPC" Then
                taxpayer = "SIP Cancellation"
            End If
            schemename = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
            fundplanname = dsgetdata.Tables(1).Rows(0)("pln").ToString()
            options = dsgetdata.Tables(1).Rows(0)("opt").ToString()


            seriesamount = dsgetdata.Tables(1).Rows(0)("amt").ToString()

            ' Each optional column is used only when it exists and is non-empty. Otherwise the
            ' variable stays Nothing. HtmlEncode of Nothing yields Nothing, which concatenates as
            ' an empty table cell.
            If dsgetdata.Tables(1).Columns.Contains("fromdt") Then
                If Not dsgetdata.Tables(1).Rows(0)("fromdt").ToString() = "" Then
                    fromdateVal = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("fromdt").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("todate") Then
                If Not dsgetdata.Tables(1).Rows(0)("todate").ToString() = "" Then
                    todateVal = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("todate").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                End If
            End If
            urnnumber = dsgetdata.Tables(1).Rows(0)("urnnumber").ToString()
            emailid = dsgetdata.Tables(1).Rows(0)("email").ToString()
            mobileno = dsgetdata.Tables(1).Rows(0)("mobile").ToString()

            If dsgetdata.Tables(1).Columns.Contains("tplan") Then
                If Not dsgetdata.Tables(1).Rows(0)("tplan").ToString() = "" Then
                    tfundplanname = dsgetdata.Tables(1).Rows(0)("tplan").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("toption") Then
                If Not dsgetdata.Tables(1).Rows(0)("toption").ToString() = "" Then
                    toption = dsgetdata.Tables(1).Rows(0)("toption").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("frequency") Then
                If Not dsgetdata.Tables(1).Rows(0)("frequency").ToString() = "" Then
                    frequency = dsgetdata.Tables(1).Rows(0)("frequency").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("tscheme") Then
                If Not dsgetdata.Tables(1).Rows(0)("tscheme").ToString() = "" Then
                    tschemename = dsgetdata.Tables(1).Rows(0)("tscheme").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("scheme_desc") Then
                If Not dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString() = "" Then
                    fromschemename = dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("fm_plandesc") Then
                If Not dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString() = "" Then
                    fromplanname = dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString()
                End If
            End If
            ' The order decides which name wins: scheme and pln are read after scheme_desc and
            ' fm_plandesc, so they override them whenever they are non-empty. For example, with
            ' scheme_desc "Alpha Growth" and scheme "AG", a SIP or SWP mail shows "AG".
            If dsgetdata.Tables(1).Columns.Contains("scheme") Then
                If Not dsgetdata.Tables(1).Rows(0)("scheme").ToString() = "" Then
                    fromschemename = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("pln") Then
                If Not dsgetdata.Tables(1).Rows(0)("pln").ToString() = "" Then
                    fromplanname = dsgetdata.Tables(1).Rows(0)("pln").ToString()
                End If
            End If
            ' STP cancellations reapply the descriptive columns after the scheme/pln override. In
            ' the same example an STP mail shows "Alpha Growth", and it falls back to "AG" only
            ' when scheme_desc is empty.
            If taxpayer.ToUpper = "STPC" Or taxpayer = "STP Cancellation" Then
                If dsgetdata.Tables(1).Columns.Contains("scheme_desc") Then
                    If Not dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString() = "" Then
                        fromschemename = dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString()
                    End If
                End If
                If dsgetdata.Tables(1).Columns.Contains("fm_plandesc") Then
                    If Not dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString() = "" Then
                        fromplanname = dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString()
                    End If
                End If
            End If

            ' With an empty lname the greeting falls back to a generic "Investor". The Investor
            ' Name row further down is still written, with an empty cell.
            If Not taxpayerName = "" Then
                strbody.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + HttpUtility.HtmlEncode(taxpayerName) + " ,</b></td></tr>")
            Else
                strbody.Append("<html><body><table width='85%' ><tr><td>Dear <b>" & "Investor ,</b></td></tr>")
            End If
            strbody.Append("<tr><td>&nbsp;</td></tr>")
            strbody.Append("<tr><td><br></td></tr>")
            ' invdistflag "M" selects Taltevia branding. Any other value selects NorvaNix. The same
            ' flag also picks the button colour, sign-off, From address, Bcc list and SIP subject
            ' reference.
            If invdistflag.ToUpper = "M" Then
                strbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia MF Services Team!</span> </td></tr>")
            Else
                strbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix Distributor Services Team!</span> </td></tr>")
            End If
            strbody.Append("<tr><td>&nbsp;</td></tr>")
            ' transtype is set only for the three known labels. For any other trtype it stays
            ' Nothing, and the sentence below reads "cancel your ," with no type named.
            Dim transtype As String
            If taxpayer.ToUpper = "STPC" Or taxpayer = "STP Cancellation" Then
                transtype = "STP"
            ElseIf taxpayer.ToUpper = "SWPC" Or taxpayer = "SWP Cancellation" Then
                transtype = "SWP"
            ElseIf taxpayer.ToUpper = "SIPC" Or taxpayer = "SIP Cancellation" Then
                transtype = "SIP"
            End If
            strbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Distributor has initiated a request to cancel your " + transtype + ", please check the details below and click on the proceed button for authorising this transaction.</span></td></tr>")
            strbody.Append("<tr><td>&nbsp;</td></tr>")
            strbody.Append("<tr><td>&nbsp;</td></tr>")
            strbody.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" & HttpUtility.HtmlEncode(ihno) & "</td></tr>")
            strbody.Append("<tr><td>Transaction Initiated On</td><td>" & HttpUtility.HtmlEncode(dateofPayment) & "</td></tr>")
            strbody.Append("<tr><td>Distributor Name</td><td>" & HttpUtility.HtmlEncode(distname) & "</td></tr>")
            strbody.Append("<tr><td>ARN Code</td><td>" & HttpUtility.HtmlEncode(ARNcode) & "</td></tr>")
            strbody.Append("<tr><td>Investor Name</td><td>" & HttpUtility.HtmlEncode(taxpayerName) & "</td></tr>")
            ' A folio of "0" is shown as "Yet to be allotted" rather than the number.
            If Not folionumber = "0" Then
                strbody.Append("<tr><td>Folio Number</td><td>" & HttpUtility.HtmlEncode(folionumber) & "</td></tr>")
            Else
                strbody.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If
            strbody.Append("<tr><td>Transaction Type</td><td>" & HttpUtility.HtmlEncode(taxpayer) & "</td></tr>")
            ' SWP has no target scheme, so its row is labelled plain "Scheme/Plan". STP and SIP
            ' use "From Scheme/Plan".
            If taxpayer.ToUpper = "SWP CANCELLATION" Then
                strbody.Append("<tr><td>Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(fromschemename) + " / " + HttpUtility.HtmlEncode(fromplanname) + "</td></tr>")
            Else
                strbody.Append("<tr><td>From Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(fromschemename) + " / " + HttpUtility.HtmlEncode(fromplanname) + "</td></tr>")
            End If
            ' The three blocks below are mutually exclusive because taxpayer holds a single label.
            ' STP adds the target scheme and frequency rows. SWP adds frequency but no target. SIP
            ' adds only the amount and dates. An unrecognised type gets none of these rows.
            If taxpayer.ToUpper = "STPC" Or taxpayer = "STP Cancellation" Then
                strbody.Append("<tr><td>STP Amount</td><td>Rs." & HttpUtility.HtmlEncode(seriesamount) & " /- </td></tr>")
                strbody.Append("<tr><td>STP Start Date</td><td>" & HttpUtility.HtmlEncode(fromdateVal) & "</td></tr>")
                strbody.Append("<tr><td>STP End Date</td><td>" & HttpUtility.HtmlEncode(todateVal) & "</td></tr>")
                strbody.Append("<tr><td>To Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(tschemename) + " / " + HttpUtility.HtmlEncode(tfundplanname) + "</td></tr>")
                strbody.Append("<tr><td>Frequency</td><td>" & HttpUtility.HtmlEncode(frequency) & "</td></tr>")
            End If
            If taxpayer.ToUpper = "SWPC" Or taxpayer = "SWP Cancellation" Then
                strbody.Append("<tr><td>SWP Amount</td><td>Rs." & HttpUtility.HtmlEncode(seriesamount) & " /- </td></tr>")
                strbody.Append("<tr><td>SWP Start Date</td><td>" & HttpUtility.HtmlEncode(fromdateVal) & "</td></tr>")
                strbody.Append("<tr><td>SWP End Date</td><td>" & HttpUtility.HtmlEncode(todateVal) & "</td></tr>")
                strbody.Append("<tr><td>Frequency</td><td>" & HttpUtility.HtmlEncode(frequency) & "</td></tr>")
            End If
            If taxpayer.ToUpper = "SIPC" Or taxpayer = "SIP Cancellation" Then
                strbody.Append("<tr><td>SIP Amount</td><td>Rs." & HttpUtility.HtmlEncode(seriesamount) & " /- </td></tr>")
                strbody.Append("<tr><td>SIP Start Date</td><td>" & HttpUtility.HtmlEncode(fromdateVal) & "</td></tr>")
                strbody.Append("<tr><td>SIP End Date</td><td>" & HttpUtility.HtmlEncode(todateVal) & "</td></tr>")
            End If
            strbody.Append("<tr><td>Investor Contact Details</td><td>" & HttpUtility.HtmlEncode(emailid) & "</td></tr></table>")
            ' The url is attribute-encoded so quotes or ampersands cannot break the href. Only the
            ' button colour differs between the two brandings.
            If invdistflag.ToUpper = "M" Then
                strbody.Append("<br><a style='display: block; width: 115px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlAttributeEncode(url) & "'>Proceed</a>")
            Else
                strbody.Append("<br><a style='display: block; width: 115px; height: 25px; background: #4E9CAF; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlAttributeEncode(url) & "'>Proceed</a>")
            End If
            strbody.Append("<br>&nbsp;")
            strbody.Append("<br>Regards,")
            If invdistflag.ToUpper = "M" Then
                strbody.Append("<br> Taltevia MF Team")
                strbody.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  customercare@fundservices.example for further assistance.</span> ")
                strbody.Append("</body></html>")
            Else
                strbody.Append("<br> NorvaNix Distributor Services")
                strbody.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & frmEmailid_distributor & " for further assistance.</span> ")
                strbody.Append("</body></html>")
            End If

            ' iMsg is declared without a type, so every member access below is late-bound at run
            ' time. The configuration fields take effect only after Update is called. A missing
            ' CDO component or a wrong member name surfaces as an exception in the catch block.
            Dim iMsg
            iMsg = CreateObject("CDO.Message")

            With iMsg.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Host
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = Port_Smpt
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = UserName_Smtp
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = Password_Smpt
                .Update()
            End With

            ' The custom header value joins a fixed tag, fundschemename, the folio number and the
            ' ihno with underscores. Update commits the header to the message.
            With iMsg.Fields
                .Item("urn:schemas:mailheader:X-APIHEADER") = "JallaTix_sendSipCancellation_InvMail_" & fundschemename & "_" & folionumber & "_" & ihno
                .Update()
            End With

            ' With flag "M" both the sender and the Bcc list come from the "M"-specific settings.
            ' Every other flag value uses the distributor From address and the LinkMailBCC list.
            If invdistflag.ToUpper = "M" Then
                iMsg.From = frmEmailid_Taltevia
            Else
                iMsg.From = frmEmailid_distributor
            End If

            iMsg.To = emailid

            If invdistflag.ToUpper = "M" Then
                iMsg.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")
            Else
                iMsg.bcc = frmEmailBcc
            End If
            ' Both identifiers default to empty strings when their columns are absent. trxnihno
            ' reads the same ihno column as above but stays empty if the catch runs before this
            ' point. Those empty values are what the failure log then records.
            If dsgetdata.Tables(1).Columns.Contains("appno") Then
                appno = dsgetdata.Tables(1).Rows(0)("appno").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("ihno") Then
                trxnihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            End If

            'inserting subject dynamically as per transaction


            If taxpayer.ToUpper = "STPC" Or taxpayer = "STP Cancellation" Then
                iMsg.subject = "Authorization required for  STP cancellation – Ref " & appno
            End If
            If taxpayer.ToUpper = "SWPC" Or taxpayer = "SWP Cancellation" Then
                iMsg.subject = "Authorization required for  SWP cancellation – Ref " & appno
            End If
            If taxpayer.ToUpper = "SIPC" Or taxpayer = "SIP Cancellation" Then
                If invdistflag.ToUpper = "M" Then
                    iMsg.subject = "Authorization required for  SIP cancellation – Ref " & trxnihno
                Else
                    iMsg.subject = "Authorization required for  SIP cancellation – Ref " & appno
                End If
            End If

            iMsg.htmlBody = strbody.ToString()

            ' The "Initiated to Investor" entry is written before Send, so an attempt is recorded
            ' even when Send throws. In that case the catch block adds a failure entry for the
            ' same identifiers.
            Ktrack_SaveLinkLog(trxnihno, appno, Fund, userid, url, taxpayer, "", "Initiated to Investor", emailid, "")

            iMsg.Send()

            ' Only a returnCode of exactly "0" counts as success. Success logs "Sent to Investor"
            ' and sets the returned status. Any other value logs a failure and the default failure
            ' text is returned.
            Dim returnCode As String
            returnCode = CType(objmail.DeliveryNotificationOptions, String)
            If returnCode = "0" Then
                Ktrack_SaveLinkLog(trxnihno, appno, Fund, userid, url, taxpayer, "", "Sent to Investor", emailid, "")
                mailStatus = "Sent to Investor"

                ' The DataSet is a reference type, so renaming its tables here is visible to the
                ' caller after the method returns. The rename happens only on the success branch.
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            Else
                Ktrack_SaveLinkLog(trxnihno, appno, Fund, userid, url, taxpayer, "", "MailSent Failed to Investor", emailid, "")
            End If
            iMsg = Nothing
        Catch ex As Exception
            Ktrack_SaveLinkLog(trxnihno, appno, Fund, userid, url, taxpayer, "", "MailSent Failed to Investor", emailid, "")
            WriteLog(ex.Message(), ex.Source(), DateTime.Now.ToString(), "sendSipCancellation_InvMail", "")
        End Try

        ' Callers tell success from failure only by comparing this string with "Sent to Investor".
        Return mailStatus
    End Function
End Class
