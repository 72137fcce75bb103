' Builds and sends an HTML notice to a distributor's agent when an STP, SWP or SIP cancellation
' request has been initiated. The single method reads the first row of the dataset's second table
' and turns the transaction type code into a display name. It then assembles a bordered details
' table whose rows depend on that type and sends it through a late-bound CDO message configured
' from application settings. After a send that raises no error it renames the dataset's tables so
' the caller sees them under fixed names. Any failure along the way is logged and swallowed.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Text
Imports System.Globalization
Imports System.Web.Script.Serialization
Imports System.Web.Util
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Newtonsoft.Json
Imports System.Net
Imports System.Net.Mail
Imports System.Text.Encoding
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Reflection.Assembly
Imports Microsoft.Reporting.WebForms
Imports System.ServiceModel
Imports System.Web.Security

Partial Public Class GetData

    ''' <summary>
    ''' Takes the request data in dsgetdata and touches only Tables(0) and Tables(1), reading only
    ''' row 0 of Tables(1). No value is ever assigned to the function result, so callers receive
    ''' Nothing whether the mail goes out or an exception is logged.
    ''' </summary>
    Public Function sendSipCancellation_DistMail_New_16072020(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, Optional ByVal pangno As String = "", Optional ByVal Os As String = "") As String
        Dim machine_cd As String
        Dim Machine_str As String

        Dim SmtpMail As New System.Net.Mail.SmtpClient

        Dim deliverystatus As String
        Dim st As String
        Dim result As String
        Dim subject As String
        Dim emailuserid As String
        Dim scheme As String
        Dim locIP As String
        Dim SmtpPortnumber As String
        Dim Smtpserver As String
        Dim username As String
        Dim password As String
        Dim sendusing As String
        Dim Smtpauthenticate As String
        Dim appno As String = ""
        Dim ihno As String = ""


        Dim mail As New System.Net.Mail.MailMessage
        emailuserid = HttpUtility.UrlDecode(emailuserid)
        Dim senderemailid1 As String
        Dim PreferredEmailID As String
        Dim distributorFromEmail As String
        Dim machine_name As String
        Dim status As String
        Dim amt As String
        Dim trtype As String
        Dim folio As String
        Dim scheme1 As String
        Dim tScheme As String
        Dim ihnumber As String
        Dim lname As String
        Dim sqstaff As String
        Dim entdate As String
        Dim aname As String
        Dim arncode As String
        Dim acno As String
        Dim agentmailid As String
        Dim BCC As String
        Dim pln As String
        Dim pln1 As String
        Dim opt As String
        Dim fromdate As String
        Dim todate As String
        Dim urnno As String
        Dim tPlan As String
        Dim tOption As String
        Dim frequency As String
        Try

            ' All SMTP settings come from appSettings. A missing key returns Nothing, so ToString
            ' throws, control jumps straight to the Catch and no mail is sent.
            senderemailid1 = "noreply@sender.example"
            Smtpserver = ConfigurationManager.AppSettings("Server").ToString
            username = ConfigurationManager.AppSettings("smtpUserName").ToString
            password = ConfigurationManager.AppSettings("smtpPassword").ToString
            SmtpPortnumber = ConfigurationManager.AppSettings("smtpserverport").ToString
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString
            Smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString

            ' The distributor address is both the sender and the help address printed at the foot
            ' of the body. The BCC setting is copied onto the message.
            distributorFromEmail = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            BCC = ConfigurationManager.AppSettings("LinkMailBCC").ToString()

            Dim body As New StringBuilder()
            Dim ClientNameMF As String = ""
            ' These columns are read without a Columns.Contains check. Tables(1) must therefore
            ' have at least one row and contain lname, ihno, entdate, Aname, dd_agent, acno,
            ' trtype, scheme, pln, opt and amt, or the Catch takes over.
            lname = If(dsgetdata.Tables(1).Rows(0)("lname").ToString() <> "", dsgetdata.Tables(1).Rows(0)("lname").ToString(), "")
            ihnumber = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            ' entdate must parse under the current culture and is then printed on a 12-hour clock,
            ' so an entry made at 15:05:09 shows its time as 03:05:09 PM.
            entdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("entdate").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            aname = dsgetdata.Tables(1).Rows(0)("Aname").ToString()
            arncode = dsgetdata.Tables(1).Rows(0)("dd_agent").ToString()
            acno = dsgetdata.Tables(1).Rows(0)("acno").ToString()
            trtype = dsgetdata.Tables(1).Rows(0)("trtype").ToString()
            ' The short code is replaced by its display name here, so every later type check
            ' matches on the display string. Any code other than these three stays as it is, which
            ' leaves tracode and the subject unset and adds none of the type-specific rows.
            If trtype.ToUpper = "STPC" Then
                trtype = "STP Cancellation"
            ElseIf trtype.ToUpper = "SWPC" Then
                trtype = "SWP Cancellation"
            ElseIf trtype.ToUpper = "SIPC" Then
                trtype = "SIP Cancellation"
            End If
            scheme = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
            pln = dsgetdata.Tables(1).Rows(0)("pln").ToString()
            opt = dsgetdata.Tables(1).Rows(0)("opt").ToString()
            amt = dsgetdata.Tables(1).Rows(0)("amt").ToString()
            ' Optional columns all follow one pattern: the variable is set only when the column
            ' exists and its value is non-empty. Otherwise it stays Nothing and concatenates into
            ' the HTML as an empty cell.
            If (dsgetdata.Tables(1).Columns.Contains("fromdt")) Then
                If (dsgetdata.Tables(1).Rows(0)("fromdt").ToString() <> "") Then
                    fromdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("fromdt").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                End If
            End If

            If (dsgetdata.Tables(1).Columns.Contains("todate")) Then
                If (dsgetdata.Tables(1).Rows(0)("todate").ToString() <> "") Then
                    todate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("todate").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                End If
            End If

            ' urnnumber, email and Agentmail are required like the fields above. email becomes the
            ' investor contact shown in the table, and Agentmail is the only To recipient.
            urnno = dsgetdata.Tables(1).Rows(0)("urnnumber").ToString()
            emailuserid = dsgetdata.Tables(1).Rows(0)("email").ToString()
            agentmailid = dsgetdata.Tables(1).Rows(0)("Agentmail").ToString()
            If (dsgetdata.Tables(1).Columns.Contains("tplan")) Then
                If (dsgetdata.Tables(1).Rows(0)("tplan").ToString() <> "") Then
                    tPlan = dsgetdata.Tables(1).Rows(0)("tplan").ToString()
                End If
            End If
            If (dsgetdata.Tables(1).Columns.Contains("toption")) Then
                If (dsgetdata.Tables(1).Rows(0)("toption").ToString() <> "") Then
                    tOption = dsgetdata.Tables(1).Rows(0)("toption").ToString()
                End If
            End If
            If (dsgetdata.Tables(1).Columns.Contains("frequency")) Then
                If (dsgetdata.Tables(1).Rows(0)("frequency").ToString() <> "") Then
                    frequency = dsgetdata.Tables(1).Rows(0)("frequency").ToString()
                End If
            End If
            If (dsgetdata.Tables(1).Columns.Contains("tscheme")) Then
                If (dsgetdata.Tables(1).Rows(0)("tscheme").ToString() <> "") Then
                    tScheme = dsgetdata.Tables(1).Rows(0)("tscheme").ToString()
                End If
            End If
            ' scheme1 is filled twice in order, so scheme wins whenever it is non-empty. With
            ' scheme_desc 'Equity Fund' and scheme 'EQ01' the From row shows EQ01; with scheme
            ' empty it keeps Equity Fund.
            If (dsgetdata.Tables(1).Columns.Contains("scheme_desc")) Then
                If (dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString() <> "") Then
                    scheme1 = dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString()
                End If
            End If
            ' pln likewise overrides fm_plandesc, and because pln is already required above,
            ' fm_plandesc shows only when pln is empty.
            If (dsgetdata.Tables(1).Columns.Contains("fm_plandesc")) Then
                If (dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString() <> "") Then
                    pln1 = dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString()
                End If
            End If
            If (dsgetdata.Tables(1).Columns.Contains("scheme")) Then
                If (dsgetdata.Tables(1).Rows(0)("scheme").ToString() <> "") Then
                    scheme1 = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
                End If
            End If

            If (dsgetdata.Tables(1).Columns.Contains("pln")) Then
                If (dsgetdata.Tables(1).Rows(0)("pln").ToString() <> "") Then
                    pln1 = dsgetdata.Tables(1).Rows(0)("pln").ToString()
                End If
            End If
            ' appno is used only as the reference at the end of the subject and stays empty when
            ' the column is absent.
            If (dsgetdata.Tables(1).Columns.Contains("appno")) Then
                appno = dsgetdata.Tables(1).Rows(0)("appno").ToString()
            End If
            If (dsgetdata.Tables(1).Columns.Contains("ihno")) Then
                ihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            End If

            ' An empty agent name falls back to a generic salutation.
            If aname <> "" Then
                body.Append("<html><body><table width='85%' ><tr><td>Dear <b>" & aname & " ,</b></td></tr>")
            Else
                body.Append("<html><body><table width='85%' ><tr><td>Dear <b>Consultant ,</b></td></tr>")
            End If


            body.Append("<tr><td>&nbsp;</td></tr>")
            body.Append("<tr><td><br></td></tr>")
            body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Fundline Distributor Services Team!</span> </td></tr>")
            body.Append("<tr><td>&nbsp;</td></tr>")
            ' tracode is the three-letter label used in the opening sentence. Because it is
            ' derived from the already mapped trtype, the display-name comparisons are the ones
            ' that match.
            Dim tracode As String
            If trtype.ToUpper = "STPC" Or trtype = "STP Cancellation" Then
                tracode = "STP"
            ElseIf trtype.ToUpper = "SWPC" Or trtype = "SWP Cancellation" Then
                tracode = "SWP"
            ElseIf trtype.ToUpper = "SIPC" Or trtype = "SIP Cancellation" Then
                tracode = "SIP"
            End If
            body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your request for " & tracode & " cancellation has been initiated successfully. Your client will receive an email for necessary further action.</span></td></tr>")
            body.Append("<tr><td>&nbsp;</td></tr>")
            body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Below are the details of the transaction,</span></td></tr>")
            body.Append("<tr><td>&nbsp;</td></tr>")
            body.Append("<tr><td>&nbsp;</td></tr>")
            body.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" & ihnumber & "</td></tr>")
            body.Append("<tr><td>Transaction Initiated On</td><td>" & entdate & "</td></tr>")
            body.Append("<tr><td>Agent Name</td><td>" & aname & "</td></tr>")
            body.Append("<tr><td>ARN Code</td><td>" & arncode & "</td></tr>")
            body.Append("<tr><td>Investor Name</td><td>" & lname & "</td></tr>")
            ' A folio of exactly "0" means none has been allotted yet; any other value, including
            ' an empty one, is printed as it is.
            If (acno <> "0") Then
                body.Append("<tr><td>Folio Number</td><td>" & acno & "</td></tr>")
            Else
                body.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If
            body.Append("<tr><td>Transaction Type</td><td>" & trtype & "</td></tr>")
            body.Append("<tr><td>From Scheme/Plan</td><td>" & scheme1 & " / " & pln1 & "</td></tr>")

            ' For a recognised type exactly one of these three blocks adds rows. STP shows amount,
            ' dates, target scheme/plan and frequency, SWP drops the target, and SIP also drops
            ' the frequency.
            If trtype.ToUpper = "STPC" Or trtype = "STP Cancellation" Then

                body.Append("<tr><td>STP Amount</td><td>Rs." & amt & " /- </td></tr>")
                body.Append("<tr><td>STP Start Date</td><td>" + fromdate + "</td></tr>")
                body.Append("<tr><td>STP End Date</td><td>" + todate + "</td></tr>")
                body.Append("<tr><td>To Scheme/Plan</td><td>" & tScheme & " / " & tPlan & "</td></tr>")
                body.Append("<tr><td>Frequency</td><td>" & frequency & "</td></tr>")
            End If
            If trtype.ToUpper = "SWPC" Or trtype = "SWP Cancellation" Then

                body.Append("<tr><td>SWP Amount</td><td>Rs." & amt & " /- </td></tr>")
                body.Append("<tr><td>SWP Start Date</td><td>" + fromdate + "</td></tr>")
                body.Append("<tr><td>SWP End Date</td><td>" + todate + "</td></tr>")
                body.Append("<tr><td>Frequency</td><td>" & frequency & "</td></tr>")
            End If
            If trtype.ToUpper = "SIPC" Or trtype = "SIP Cancellation" Then

                body.Append("<tr><td>SIP Amount</td><td>Rs." & amt & " /- </td></tr>")
                body.Append("<tr><td>SIP Start Date</td><td>" + fromdate + "</td></tr>")
                body.Append("<tr><td>SIP End Date</td><td>" + todate + "</td></tr>")
            End If
            body.Append("<tr><td>Investor Contact Details</td><td>" & emailuserid & "</td></tr></table>")
            body.Append("<br> &nbsp;")
            body.Append("<br> Regards,")
            body.Append("<br> Fundline Distributor Services")
            body.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & distributorFromEmail & " for further assistance.</span>")
            body.Append("</body></html>")

            Dim ObjSendMail_Riskometer As Object
            ' CDO.Message is created late-bound through COM, so the members used below are
            ' resolved at run time. A misspelt or unavailable member fails only when it is
            ' reached.
            ObjSendMail_Riskometer = CreateObject("CDO.Message")

            ' These URIs are the standard CDO configuration field names. sendusing and
            ' smtpauthenticate take their numeric modes from settings, and Update must be called
            ' for the values to apply to this message.
            With ObjSendMail_Riskometer.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = SmtpPortnumber
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = Smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = username
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = password
                .Update()
            End With
            With ObjSendMail_Riskometer.Fields
                ' A custom header tags the message with machine_cd, the folio and the reference
                ' number. machine_cd is not assigned in this method, so that segment comes out
                ' empty.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Fundline_sendSipCancellation_DistMail_" + machine_cd + "_" + acno + "_" + ihnumber
                .Update()
            End With
            ' The agent is the only direct recipient; the investor address appears only inside the
            ' body.
            ObjSendMail_Riskometer.From = distributorFromEmail
            ObjSendMail_Riskometer.To = agentmailid
            ObjSendMail_Riskometer.bcc = BCC
            ' The subject reference is appno, not the ihnumber shown in the body, and an
            ' unrecognised type leaves the subject unset.
            If trtype.ToUpper = "STPC" Or trtype = "STP Cancellation" Then
                ObjSendMail_Riskometer.subject = "Authorization required for  STP cancellation – Ref " & appno
            End If
            If trtype.ToUpper = "SWPC" Or trtype = "SWP Cancellation" Then
                ObjSendMail_Riskometer.subject = "Authorization required for  SWP cancellation – Ref " & appno
            End If
            If trtype.ToUpper = "SIPC" Or trtype = "SIP Cancellation" Then
                ObjSendMail_Riskometer.subject = "Authorization required for  SIP cancellation – Ref " & appno
            End If

            ObjSendMail_Riskometer.htmlBody = body.ToString
            ' Send runs synchronously, so a connection or authentication failure throws here and
            ' skips the renaming below.
            ObjSendMail_Riskometer.Send()
            ' mail is a fresh MailMessage that is never sent, so its DeliveryNotificationOptions
            ' is the default None, which converts to "0". The renaming therefore runs whenever
            ' Send returned without an exception.
            deliverystatus = mail.DeliveryNotificationOptions
            If deliverystatus = "0" Then
                ' Renaming gives the caller's dataset fixed table names, Dtinformation for the
                ' first table and DtData for the second.
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            End If
            ' Only the reference is dropped here; the COM object is not explicitly released.
            ObjSendMail_Riskometer = Nothing

        Catch ex As Exception
            ' Every failure, from missing data to SMTP errors, is only logged with the method name
            ' and current time. Nothing is rethrown, so the caller cannot tell from the result
            ' whether the mail was sent.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "sendSipCancellation_DistMail", "")
        End Try
    End Function
End Class
