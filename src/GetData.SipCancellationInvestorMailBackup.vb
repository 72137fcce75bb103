' Builds and sends an HTML email asking an investor to authorise a distributor's request to cancel
' an STP, SWP or SIP, with every detail taken from the first row of the dataset's second table.
' The method reads SMTP settings from application configuration and maps the raw transaction code
' to a label. It then assembles the body in a StringBuilder with each value HTML-encoded and sends
' it through a late-bound CDO.Message COM object. Ktrack_SaveLinkLog is called before sending, and
' again after it with a sent or failed status. The caller gets back the status string on the
' normal path, or the exception message if anything throws.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Net
Imports System.Web
Imports System.Net.Mail
Imports System.Security.Cryptography

Partial Public Class GetData

#Region "New leaner mail sip admin"

    ''' <summary>
    ''' dsgetdata must hold at least two tables, and table 1 must have a row with lname, ihno,
    ''' entdate, Aname, dd_agent, acno, trtype, scheme, pln, opt, amt, urnnumber, email and mobile
    ''' columns; a missing table, row or column throws inside the Try and ends in the catch. url
    ''' becomes the Proceed link target, while Fund and userid are passed only to the log calls.
    ''' </summary>
    Public Function sendSipCancellation_InvMail_New_16072020(dsgetdata As DataSet, attachment As String, userid As String, url As String, pangno As String, Os As String, Fund As String) As String
        Dim sb As New Text.StringBuilder()
        Dim amt As String
        Dim fold As String
        Dim arnno As String
        Dim ddagent As String
        Dim trtype As String
        Dim appliname As String
        Dim trdate As String
        Dim schname As String
        Dim oname As String
        Dim amti As String
        Dim frqy As String
        Dim mail As String
        Dim mobile As String
        Dim fromDt As String
        Dim todate As String
        Dim email As String
        Dim client_reply_time As String
        Dim ihno As String
        Dim plann As String
        Dim op As String
        Dim trtyp As String
        Dim transtype As String
        Dim amc As String
        Dim urn As String
        Dim tplan As String
        Dim toption As String
        Dim tscheme As String
        Dim scheme_desc As String
        Dim fm_plandesc As String
        Dim SendgridLog As String

        Dim mesg As String
        Dim smtp As New SmtpClient
        Dim mailmsgb As New MailMessage
        Dim subj As String
        Dim mdt As String
        email = HttpUtility.UrlDecode(email)
        ' appno and hno start empty so the log call in the catch block has values even when the
        ' failure happens before they are read from the row.
        Dim appno As String = ""
        Dim hno As String = ""
        Dim pln As String = ""

        Try

            Dim From As String = "notify@mail.example"

            ' A missing AppSettings key yields Nothing, and the ToString call on it throws, which
            ' sends control to the catch before any mail is built.
            Dim smtpserver As String = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            Dim userName As String = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim password As String = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim port As String = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Dim frmEmailid_distributor As String = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            Dim LinkMailBCC As String = System.Configuration.ConfigurationManager.AppSettings("LinkMailBCC").ToString()

            ' An empty lname leaves appliname empty, which switches the greeting below to the
            ' generic word Investor.
            If dsgetdata.Tables(1).Rows(0)("lname").ToString() <> "" Then
                appliname = dsgetdata.Tables(1).Rows(0)("lname").ToString()
            Else
                appliname = ""
            End If
            ihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            ' entdate is parsed with the current culture and rewritten in invariant day-month-year
            ' form with a 12-hour clock, so a time of 14:05:09 is shown as 02:05:09 PM.
            trdate = Date.Parse(dsgetdata.Tables(1).Rows(0)("entdate").ToString.Trim).ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            schname = dsgetdata.Tables(1).Rows(0)("Aname").ToString()
            ddagent = dsgetdata.Tables(1).Rows(0)("dd_agent").ToString()
            fold = dsgetdata.Tables(1).Rows(0)("acno").ToString()

            trtyp = dsgetdata.Tables(1).Rows(0)("trtype").ToString()
            ' The code is compared upper-cased, so "sipc" becomes "SIP Cancellation". Any other
            ' code stays unchanged, and then no transtype, amount rows or subject are set further
            ' down.
            If trtyp.ToUpper = "STPC" Then
                trtyp = "STP Cancellation"
            ElseIf trtyp.ToUpper = "SWPC" Then
                trtyp = "SWP Cancellation"
            ElseIf trtyp.ToUpper = "SIPC" Then
                trtyp = "SIP Cancellation"
            End If

            oname = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
            plann = dsgetdata.Tables(1).Rows(0)("pln").ToString()
            op = dsgetdata.Tables(1).Rows(0)("opt").ToString()

            amti = dsgetdata.Tables(1).Rows(0)("amt").ToString()
            ' fromdt and todate are formatted as day-month-year only when the column exists and
            ' holds a value; otherwise the variable stays Nothing and its table cell renders
            ' empty.
            If dsgetdata.Tables(1).Columns.Contains("fromdt") Then
                If dsgetdata.Tables(1).Rows(0)("fromdt").ToString() <> "" Then
                    fromDt = Date.Parse(dsgetdata.Tables(1).Rows(0)("fromdt").ToString.Trim).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("todate") Then
                If dsgetdata.Tables(1).Rows(0)("todate").ToString() <> "" Then
                    todate = Date.Parse(dsgetdata.Tables(1).Rows(0)("todate").ToString.Trim).ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If

            urn = dsgetdata.Tables(1).Rows(0)("urnnumber").ToString()
            email = dsgetdata.Tables(1).Rows(0)("email").ToString()
            mobile = dsgetdata.Tables(1).Rows(0)("mobile").ToString()

            ' The optional target plan, option, frequency and target scheme columns follow the
            ' same rule: each is read only if present and non-empty.
            If dsgetdata.Tables(1).Columns.Contains("tplan") Then
                If dsgetdata.Tables(1).Rows(0)("tplan").ToString() <> "" Then
                    tplan = dsgetdata.Tables(1).Rows(0)("tplan").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("toption") Then
                If dsgetdata.Tables(1).Rows(0)("toption").ToString() <> "" Then
                    toption = dsgetdata.Tables(1).Rows(0)("toption").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("frequency") Then
                If dsgetdata.Tables(1).Rows(0)("frequency").ToString() <> "" Then
                    frqy = dsgetdata.Tables(1).Rows(0)("frequency").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("tscheme") Then
                If dsgetdata.Tables(1).Rows(0)("tscheme").ToString() <> "" Then
                    tscheme = dsgetdata.Tables(1).Rows(0)("tscheme").ToString()
                End If
            End If

            ' scheme_desc and fm_plandesc are first taken from their own columns.
            If dsgetdata.Tables(1).Columns.Contains("scheme_desc") Then
                If dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString() <> "" Then
                    scheme_desc = dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("fm_plandesc") Then
                If dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString() <> "" Then
                    fm_plandesc = dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString()
                End If
            End If

            ' These two checks run after the descriptive columns, so non-empty scheme and pln
            ' values replace them; the descriptive text survives only when scheme or pln is empty.
            If dsgetdata.Tables(1).Columns.Contains("scheme") Then
                If dsgetdata.Tables(1).Rows(0)("scheme").ToString() <> "" Then
                    scheme_desc = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("pln") Then
                If dsgetdata.Tables(1).Rows(0)("pln").ToString() <> "" Then
                    fm_plandesc = dsgetdata.Tables(1).Rows(0)("pln").ToString()
                End If
            End If

            ' Every row value is passed through HtmlEncode before being inserted, so markup
            ' characters in names or codes appear as text instead of changing the email layout.
            If appliname <> "" Then
                sb.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + HttpUtility.HtmlEncode(appliname) + " ,</b></td></tr>")
            Else
                sb.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + "Investor" + " ,</b></td></tr>")
            End If
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td><br></td></tr>")
            sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix Distributor Services Team!</span> </td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")

            ' trtyp already holds the mapped label at this point, so matching on both the raw code
            ' and the label gives the same result either way.
            If trtyp.ToUpper = "STPC" Or trtyp = "STP Cancellation" Then
                transtype = "STP"
            ElseIf trtyp.ToUpper = "SWPC" Or trtyp = "SWP Cancellation" Then
                transtype = "SWP"
            ElseIf trtyp.ToUpper = "SIPC" Or trtyp = "SIP Cancellation" Then
                transtype = "SIP"
            End If

            sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Distributor has initiated a request to cancel your " + HttpUtility.HtmlEncode(transtype) + ", please check the details below and click on the proceed button for authorising this transaction.</span></td></tr>")


            sb.Append("<tr><td>&nbsp;</td></tr>")

            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" + HttpUtility.HtmlEncode(ihno) + "</td></tr>")
            sb.Append("<tr><td>Transaction Initiated On</td><td>" + HttpUtility.HtmlEncode(trdate) + "</td></tr>")
            ' The Agent Name row shows the Aname column, and the ARN Code row shows dd_agent.
            sb.Append("<tr><td>Agent Name</td><td>" + HttpUtility.HtmlEncode(schname) + "</td></tr>")
            sb.Append("<tr><td>ARN Code</td><td>" + HttpUtility.HtmlEncode(ddagent) + "</td></tr>")
            sb.Append("<tr><td>Investor Name</td><td>" + HttpUtility.HtmlEncode(appliname) + "</td></tr>")
            ' A folio of "0" means none has been allotted yet, so fixed text is shown in place of
            ' the number.
            If fold <> "0" Then
                sb.Append("<tr><td>Folio Number</td><td>" + HttpUtility.HtmlEncode(fold) + "</td></tr>")
            Else
                sb.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If

            sb.Append("<tr><td>Transaction Type</td><td>" + HttpUtility.HtmlEncode(trtyp) + "</td></tr>")
            ' An SWP cancellation has one scheme/plan row labelled plainly; STP and SIP label it
            ' as the From side, and STP adds a To row below.
            If trtyp.ToUpper = "SWP CANCELLATION" Then
                sb.Append("<tr><td>Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(scheme_desc) + " / " + HttpUtility.HtmlEncode(fm_plandesc) + "</td></tr>")
            Else
                sb.Append("<tr><td>From Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(scheme_desc) + " / " + HttpUtility.HtmlEncode(fm_plandesc) + "</td></tr>")
            End If


            ' At most one of these three blocks matches a given trtyp. The SIP block has no
            ' frequency row and no target scheme.
            If trtyp.ToUpper = "STPC" Or trtyp = "STP Cancellation" Then
                sb.Append("<tr><td>STP Amount</td><td>Rs." + HttpUtility.HtmlEncode(amti) + " /- </td></tr>")
                sb.Append("<tr><td>STP Start Date</td><td>" + HttpUtility.HtmlEncode(fromDt) + "</td></tr>")
                sb.Append("<tr><td>STP End Date</td><td>" + HttpUtility.HtmlEncode(todate) + "</td></tr>")
                sb.Append("<tr><td>To Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(tscheme) + " / " + HttpUtility.HtmlEncode(tplan) + "</td></tr>")
                sb.Append("<tr><td>Frequency</td><td>" + HttpUtility.HtmlEncode(frqy) + "</td></tr>")
            End If
            If trtyp.ToUpper = "SWPC" Or trtyp = "SWP Cancellation" Then
                sb.Append("<tr><td>SWP Amount</td><td>Rs." + HttpUtility.HtmlEncode(amti) + " /- </td></tr>")
                sb.Append("<tr><td>SWP Start Date</td><td>" + HttpUtility.HtmlEncode(fromDt) + "</td></tr>")
                sb.Append("<tr><td>SWP End Date</td><td>" + HttpUtility.HtmlEncode(todate) + "</td></tr>")
                sb.Append("<tr><td>Frequency</td><td>" + HttpUtility.HtmlEncode(frqy) + "</td></tr>")
            End If
            If trtyp.ToUpper = "SIPC" Or trtyp = "SIP Cancellation" Then
                sb.Append("<tr><td>SIP Amount</td><td>Rs." + HttpUtility.HtmlEncode(amti) + " /- </td></tr>")
                sb.Append("<tr><td>SIP Start Date</td><td>" + HttpUtility.HtmlEncode(fromDt) + "</td></tr>")
                sb.Append("<tr><td>SIP End Date</td><td>" + HttpUtility.HtmlEncode(todate) + "</td></tr>")
            End If


            ' The investor's email address is the only contact detail placed in the table; the
            ' mobile value read earlier is not shown.
            sb.Append("<tr><td>Investor Contact Details</td><td>" + HttpUtility.HtmlEncode(email) + "</td></tr></table>")

            ' The href is single-quoted, so encoding url keeps a quote or ampersand in it from
            ' breaking the attribute.
            sb.Append("<br><a style='display: block; width: 115px; height: 25px; background: #4E9CAF; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Proceed</a>")

            sb.Append("<br>&nbsp;")


            sb.Append("<br>Regards,")
            sb.Append("<br> NorvaNix Distributor Services")
            sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at " + " " + HttpUtility.HtmlEncode(frmEmailid_distributor) + " for further assistance.</span> ")

            sb.Append("</body></html>")


            Dim cdoMessage As Object
            ' The object is created late-bound by ProgID, so CDO must be registered on the server.
            ' The Configuration fields are committed by Update before any message property is set.
            cdoMessage = CreateObject("CDO.Message")
            With cdoMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = port
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = userName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = password
                .Update()
            End With

            With cdoMessage.Fields
                ' The custom X-APIHEADER header joins a fixed prefix, amc, the folio and the
                ' reference number with underscores, which tags the message for tracking.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "JallaTix_sendSipCancellation_InvMail_" + amc + "_" + fold + "_" + ihno
                .Update()
            End With

            ' The sender and BCC come from configuration, while the recipient is the email column
            ' of the row.
            cdoMessage.From = frmEmailid_distributor
            cdoMessage.To = email
            cdoMessage.bcc = LinkMailBCC

            ' appno and hno are read only when their columns exist; otherwise they stay empty, and
            ' the subject then ends with "Ref " and nothing after it.
            If dsgetdata.Tables(1).Columns.Contains("appno") Then
                appno = dsgetdata.Tables(1).Rows(0)("appno").ToString
            End If

            If dsgetdata.Tables(1).Columns.Contains("ihno") Then
                hno = dsgetdata.Tables(1).Rows(0)("ihno").ToString
            End If

            ' The subject is chosen from the same three transaction types; an unmatched type
            ' leaves the subject unset.
            If trtyp.ToUpper = "STPC" Or trtyp = "STP Cancellation" Then
                cdoMessage.subject = "Authorization required for  STP cancellation – Ref " + appno
            End If
            If trtyp.ToUpper = "SWPC" Or trtyp = "SWP Cancellation" Then
                cdoMessage.subject = "Authorization required for  SWP cancellation – Ref " + appno
            End If
            If trtyp.ToUpper = "SIPC" Or trtyp = "SIP Cancellation" Then
                cdoMessage.subject = "Authorization required for  SIP cancellation – Ref " + appno
            End If

            cdoMessage.htmlBody = sb.ToString()

            ' The Initiated entry is written before Send, so a record exists even if Send throws
            ' and the catch then logs the failure.
            Ktrack_SaveLinkLog(hno, appno, Fund, userid, url, trtyp, "", "Initiated to Investor", email,
                               "")

            cdoMessage.Send()

            ' mesg takes the DeliveryNotificationOptions of mailmsgb, which this method never
            ' changes. Its default of None converts to "0", so once Send returns without throwing,
            ' the sent branch runs.
            mesg = mailmsgb.DeliveryNotificationOptions

            If mesg = "0" Then

                Ktrack_SaveLinkLog(hno, appno, Fund, userid, url, trtyp, "", "Sent to Investor", email,
                               "")

                ' Renaming the tables changes the caller's DataSet, so after a sent mail the
                ' caller sees the names Dtinformation and DtData.
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else

                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If


            Else
                Ktrack_SaveLinkLog(hno, appno, Fund, userid, url, trtyp, "", "MailSent Failed to Investor", email,
                               "")
            End If

            ' Dropping the reference lets the COM object be released.
            cdoMessage = Nothing
            Return mesg

        Catch ex As Exception
            ' The failure is logged with whatever values were gathered before the exception; trtyp
            ' may still be Nothing if reading the row failed. Returning ex.Message lets callers
            ' tell an error apart from the normal status string.
            Ktrack_SaveLinkLog(hno, appno, Fund, userid, url, trtyp, "", "MailSent Failed to Investor", email,
                               "")
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "sendSipCancellation_InvMail", "")
            Return ex.Message

        End Try

    End Function


#End Region

End Class
