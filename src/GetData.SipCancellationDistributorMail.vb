' Builds an HTML notice telling a distributor that an STP, SWP or SIP cancellation request has
' started, and sends it through a late-bound CDO.Message COM object. Every transaction detail
' comes from row 0 of the second table in the supplied DataSet, and SMTP settings, senders and BCC
' lists come from appSettings. The invdistflag value "M" (any case) selects one set of greeting,
' signature, sender and BCC list, and any other value selects the other set. Any exception is
' caught and written to the log rather than passed to the caller.
Imports System.Xml.Serialization
Imports System.Math
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Net.Mail
Imports System.Net
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WebForms
Imports System.Globalization
Imports ValneTia.SOLeadSubmitDS
Imports System.Data.OleDb
Imports System.Web.Script.Serialization


Imports System
Imports System.Linq
Imports System.Runtime.Serialization.Json
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Channels
Imports System.IO.Stream
Imports System.Data
Imports System.Configuration
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Configuration
Imports System.Web.Security
Imports System.Security.Principal
Imports System.Data.SqlTypes
Imports System.Web.SessionState
Imports System.Runtime.CompilerServices
Imports CodeSmith
Imports Newtonsoft

Partial Public Class GetData


    ''' <summary>
    ''' Precondition: dsgetdata needs at least two tables, and Tables(1) needs a row 0 with the
    ''' columns lname, ihno, entdate, Aname, dd_agent, acno, trtype, scheme, pln, amt, urnnumber,
    ''' email and Agentmail. These are read without a Contains check, so a missing one throws, the
    ''' Catch logs it, and no mail goes out. The other columns are optional.
    ''' </summary>
    Public Function sendSipCancellation_DistMail_New(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, ByVal pangno As String, ByVal Os As String, ByVal invdistflag As String) As String

        Dim _strjoinid As String
        Dim senmail As SmtpClient = New SmtpClient
        Dim appno As String = ""
        Dim ihno As String = ""
        Dim message As New MailMessage
        Dim invstmail As String

        invstmail = System.Web.HttpUtility.UrlDecode(invstmail)
        Try
            Dim smtpServer As String
            Dim fromname As String
            Dim distibutormail As String
            Dim tplan As String
            Dim toption As String
            Dim frequency As String
            Dim tscheme As String
            Dim sourcescheme_code As String
            Dim strstpfromDate As String
            Dim strstptodate As String
            Dim userlogin As String = userid

            fromname = "mfspins@mfs.example"
            ' smtpServer holds the SMTP server host from the "Server" key, not a sender address;
            ' it is used only as the CDO smtpserver field.
            smtpServer = System.Configuration.ConfigurationManager.AppSettings("Server").ToString

            ' AppSettings returns Nothing for a missing key, so ToString on that key throws before
            ' any mail is built, and the error is logged.
            Dim smtpUserName As String = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim smtpPassword As String = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim smtpserverport As String = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()

            ' When invdistflag is not "M", this value is used both as the sender and as the
            ' contact address in the signature.
            Dim frmEmailid As String = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            Dim bccLinkmailid As String = System.Configuration.ConfigurationManager.AppSettings("LinkMailBCC").ToString()
            Dim frmEmailid_Miraedistributor As String = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()

            Dim sb As New System.Text.StringBuilder
            Dim isubject As String = ""

            Dim mobilenumch As String
            ' The lname column fills the "Investor Name" row. A DBNull value turns into an empty
            ' string here, so both branches give the same result.
            If dsgetdata.Tables(1).Rows(0)("lname").ToString() <> "" Then
                mobilenumch = dsgetdata.Tables(1).Rows(0)("lname").ToString()
            Else
                mobilenumch = ""
            End If


            Dim ihnorep As String = dsgetdata.Tables(1).Rows(0)("ihno").ToString()

            Dim datetimerep As String = dsgetdata.Tables(1).Rows(0)("entdate").ToString().Trim()
            ' DateTime.Parse uses the server's current culture, so entdate must be in a format
            ' that culture accepts or the whole send is abandoned. The hh/tt pattern gives a
            ' 12-hour clock, so a time of 14:05:09 shows as "02:05:09 PM".
            Dim DateTime1 As DateTime = DateTime.Parse(datetimerep)
            Dim Date1 As String = DateTime1.ToString("dd-MM-yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)

            Dim arnname As String = dsgetdata.Tables(1).Rows(0)("Aname").ToString()


            Dim arnnumber As String = dsgetdata.Tables(1).Rows(0)("dd_agent").ToString()


            Dim acno As String = dsgetdata.Tables(1).Rows(0)("acno").ToString()


            Dim trtype As String = dsgetdata.Tables(1).Rows(0)("trtype").ToString()
            ' Turns the raw code into a label, ignoring case; for example "sipc" becomes "SIP
            ' Cancellation". Other codes stay as they are. The later checks test both the code and
            ' the label, so either form matches.
            If trtype.ToUpper() = "STPC" Then
                trtype = "STP Cancellation"
            ElseIf trtype.ToUpper() = "SWPC" Then
                trtype = "SWP Cancellation"
            ElseIf trtype.ToUpper() = "SIPC" Then
                trtype = "SIP Cancellation"
            End If

            Dim schname As String = dsgetdata.Tables(1).Rows(0)("scheme").ToString()


            Dim planrep As String = dsgetdata.Tables(1).Rows(0)("pln").ToString()


            ' opt is optional and falls back to an empty string when the column is absent.
            Dim optionrep As String = If(dsgetdata.Tables(1).Columns.Contains("opt"), dsgetdata.Tables(1).Rows(0)("opt").ToString(), "")

            Dim imath As String = dsgetdata.Tables(1).Rows(0)("amt").ToString()
            ' The start and end dates are reformatted to dd-MM-yyyy only when the column exists
            ' and is not empty. Otherwise the variables stay Nothing, and concatenating Nothing
            ' produces an empty table cell.
            If dsgetdata.Tables(1).Columns.Contains("fromdt") = True Then
                If dsgetdata.Tables(1).Rows(0)("fromdt").ToString() <> "" Then
                    strstpfromDate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("fromdt").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("todate") = True Then
                If dsgetdata.Tables(1).Rows(0)("todate").ToString() <> "" Then
                    strstptodate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("todate").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                End If
            End If


            Dim urnnumber1 As String = dsgetdata.Tables(1).Rows(0)("urnnumber").ToString()

            invstmail = dsgetdata.Tables(1).Rows(0)("email").ToString()

            distibutormail = dsgetdata.Tables(1).Rows(0)("Agentmail").ToString()


            ' tplan, toption, frequency and tscheme follow the same rule: they are set only from a
            ' present, non-empty column, and otherwise appear blank in the body.
            If dsgetdata.Tables(1).Columns.Contains("tplan") = True Then
                If dsgetdata.Tables(1).Rows(0)("tplan").ToString() <> "" Then
                    tplan = dsgetdata.Tables(1).Rows(0)("tplan").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("toption") = True Then
                If dsgetdata.Tables(1).Rows(0)("toption").ToString() <> "" Then
                    toption = dsgetdata.Tables(1).Rows(0)("toption").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("frequency") = True Then
                If dsgetdata.Tables(1).Rows(0)("frequency").ToString() <> "" Then
                    frequency = dsgetdata.Tables(1).Rows(0)("frequency").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("tscheme") = True Then
                If dsgetdata.Tables(1).Rows(0)("tscheme").ToString() <> "" Then
                    tscheme = dsgetdata.Tables(1).Rows(0)("tscheme").ToString()
                End If
            End If
            ' Order matters here. scheme_desc and fm_plandesc are applied first, and scheme and
            ' pln then overwrite them when non-empty. Because scheme and pln were already read
            ' without a guard, their Contains checks always pass at this point. For example, if
            ' scheme is "" and scheme_desc is "Equity Fund", the row shows "Equity Fund".
            If dsgetdata.Tables(1).Columns.Contains("scheme_desc") = True Then
                If dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString() <> "" Then
                    sourcescheme_code = dsgetdata.Tables(1).Rows(0)("scheme_desc").ToString()
                End If
            End If
            If dsgetdata.Tables(1).Columns.Contains("fm_plandesc") = True Then
                If dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString() <> "" Then
                    planrep = dsgetdata.Tables(1).Rows(0)("fm_plandesc").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("scheme") = True Then
                If dsgetdata.Tables(1).Rows(0)("scheme").ToString() <> "" Then
                    sourcescheme_code = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
                End If
            End If

            If dsgetdata.Tables(1).Columns.Contains("pln") = True Then
                If dsgetdata.Tables(1).Rows(0)("pln").ToString() <> "" Then
                    planrep = dsgetdata.Tables(1).Rows(0)("pln").ToString()
                End If
            End If

            ' appno is used only in the subject line. If the column is missing, it stays "" and
            ' the subject ends in "Ref ".
            If dsgetdata.Tables(1).Columns.Contains("appno") = True Then
                appno = dsgetdata.Tables(1).Rows(0)("appno").ToString()
            End If

            If dsgetdata.Tables(1).Columns.Contains("ihno") = True Then
                ihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            End If


            ' If Aname is empty, the salutation falls back to a generic title instead of the
            ' distributor's name.
            If arnname <> "" Then
                sb.Append("<html><body><table width='85%' ><tr><td>Dear <b>" & arnname & " ,</b></td></tr>")
            Else
                sb.Append("<html><body><table width='85%' ><tr><td>Dear <b>Consultant ,</b></td></tr>")
            End If

            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td><br></td></tr>")
            ' invdistflag is compared after ToUpper, so "m" also counts. A Nothing flag would
            ' throw here, and the Catch would log it.
            If invdistflag.ToUpper() = "M" Then
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia MF Services Team!</span> </td></tr>")
            Else
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix Distributor Services Team!</span> </td></tr>")
            End If


            sb.Append("<tr><td>&nbsp;</td></tr>")
            ' If trtype is not one of the three recognised values, cancellationType stays Nothing
            ' and the sentence below prints no type.
            Dim cancellationType As String
            If trtype.ToUpper() = "STPC" Or trtype = "STP Cancellation" Then
                cancellationType = "STP"
            ElseIf trtype.ToUpper() = "SWPC" Or trtype = "SWP Cancellation" Then
                cancellationType = "SWP"
            ElseIf trtype.ToUpper() = "SIPC" Or trtype = "SIP Cancellation" Then
                cancellationType = "SIP"
            End If
            sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your request for " & cancellationType & " cancellation has been initiated successfully. Your client will receive an email for necessary further action.</span></td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")

            sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Below are the details of the transaction,</span></td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            sb.Append("<tr><td>&nbsp;</td></tr>")
            ' The bordered detail table always lists its rows in this order: common rows, then
            ' rows specific to the type, then the contact row that closes the table.
            sb.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" & ihnorep & "</td></tr>")
            sb.Append("<tr><td>Transaction Initiated On</td><td>" & Date1 & "</td></tr>")
            sb.Append("<tr><td>Distributor Name</td><td>" & arnname & "</td></tr>")
            sb.Append("<tr><td>ARN Code</td><td>" & arnnumber & "</td></tr>")
            sb.Append("<tr><td>Investor Name</td><td>" & mobilenumch & "</td></tr>")
            ' Only the exact value "0" counts as a folio not yet allotted. An empty acno prints an
            ' empty cell.
            If acno <> "0" Then
                sb.Append("<tr><td>Folio Number</td><td>" & acno & "</td></tr>")
            Else
                sb.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If

            sb.Append("<tr><td>Transaction Type</td><td>" & trtype & "</td></tr>")
            sb.Append("<tr><td>From Scheme/Plan</td><td>" & sourcescheme_code & " / " & planrep & "</td></tr>")

            ' At most one of these three blocks runs, because trtype holds one label. Only STP
            ' adds the destination scheme/plan, both STP and SWP add Frequency, and SIP adds
            ' neither. The amount is printed unformatted, so an amt of "5000" shows as "Rs.5000
            ' /-".
            If trtype.ToUpper() = "STPC" Or trtype = "STP Cancellation" Then
                sb.Append("<tr><td>STP Amount</td><td>Rs." & imath & " /- </td></tr>")
                sb.Append("<tr><td>STP Start Date</td><td>" & strstpfromDate & "</td></tr>")
                sb.Append("<tr><td>STP End Date</td><td>" & strstptodate & "</td></tr>")
                sb.Append("<tr><td>To Scheme/Plan</td><td>" & tscheme & " / " & tplan & "</td></tr>")
                sb.Append("<tr><td>Frequency</td><td>" & frequency & "</td></tr>")
            End If

            If trtype.ToUpper() = "SWPC" Or trtype = "SWP Cancellation" Then
                sb.Append("<tr><td>SWP Amount</td><td>Rs." & imath & " /- </td></tr>")
                sb.Append("<tr><td>SWP Start Date</td><td>" & strstpfromDate & "</td></tr>")
                sb.Append("<tr><td>SWP End Date</td><td>" & strstptodate & "</td></tr>")
                sb.Append("<tr><td>Frequency</td><td>" & frequency & "</td></tr>")
            End If

            If trtype.ToUpper() = "SIPC" Or trtype = "SIP Cancellation" Then
                sb.Append("<tr><td>SIP Amount</td><td>Rs." & imath & " /- </td></tr>")
                sb.Append("<tr><td>SIP Start Date</td><td>" & strstpfromDate & "</td></tr>")
                sb.Append("<tr><td>SIP End Date</td><td>" & strstptodate & "</td></tr>")
            End If


            ' The investor's email address from the email column appears as the contact details,
            ' and this row also closes the detail table.
            sb.Append("<tr><td>Investor Contact Details</td><td>" & invstmail & "</td></tr></table>")
            sb.Append("<br> &nbsp;")
            sb.Append("<br> Regards,")
            ' The same flag that chose the greeting also chooses the signature and the help
            ' address, so both ends of the message belong to the same set.
            If invdistflag.ToUpper() = "M" Then
                sb.Append("<br> Taltevia MF Services")
                sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  customercare@amc.example for further assistance.</span>")
                sb.Append("</body></html>")
            Else
                sb.Append("<br> NorvaNix Distributor Services")
                sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & frmEmailid & " for further assistance.</span>")
                sb.Append("</body></html>")
            End If

            ' CreateObject binds late, so every member used on cdo is resolved at run time. The
            ' CDO COM component must be registered on the server. The configuration fields have to
            ' be set and committed with Update before Send for the SMTP settings to take effect.
            Dim cdo As Object = CreateObject("CDO.Message")
            With cdo.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With
            With cdo.Fields
                ' A custom header joins the login, folio and reference number with underscores.
                ' For example, user "u1", folio "123" and reference "456" give a value ending in
                ' "_u1_123_456", which lets a sent message be traced back to its transaction.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "JallaTix_sendSipCancellation_DistMail_" & userlogin & "_" & acno & "_" & ihnorep
                .Update()
            End With

            ' The sender and BCC list both depend on the flag. The "M" BCC key is read without
            ' ToString, so a missing key gives Nothing instead of throwing.
            If invdistflag.ToUpper() = "M" Then
                cdo.From = frmEmailid_Miraedistributor
            Else
                cdo.From = frmEmailid
            End If

            cdo.To = distibutormail
            If invdistflag.ToUpper() = "M" Then
                cdo.bcc = System.Configuration.ConfigurationManager.AppSettings("TalteviaBccMailids")
            Else
                cdo.bcc = bccLinkmailid
            End If

            ' A subject is set only for the three recognised cancellation types. It carries appno
            ' as the reference, while the body shows ihno.
            If trtype.ToUpper() = "STPC" Or trtype = "STP Cancellation" Then
                cdo.subject = "Authorization required for  STP cancellation – Ref " & appno
            End If


            If trtype.ToUpper() = "SWPC" Or trtype = "SWP Cancellation" Then
                cdo.subject = "Authorization required for  SWP cancellation – Ref " & appno
            End If

            If trtype.ToUpper() = "SIPC" Or trtype = "SIP Cancellation" Then
                cdo.subject = "Authorization required for  SIP cancellation – Ref " & appno
            End If

            ' Any error raised by Send goes to the Catch, which skips the table renaming below.
            cdo.htmlBody = sb.ToString
            cdo.Send()
            ' message is never given any options, so its DeliveryNotificationOptions stays at None
            ' and converts to "0". As a result, the renaming block runs after every Send that does
            ' not throw.
            Dim ress As String = message.DeliveryNotificationOptions
            If ress = "0" Then

                ' Renames the tables in the caller's DataSet, so later code can refer to them by
                ' name. Since Tables(1) was already read above, the two-table branch is the one
                ' that runs in practice.
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If

            End If

            cdo = Nothing

        Catch ex As Exception
            ' The exception is logged under the method name without the "_New" suffix and is not
            ' rethrown, so the caller gets the same return value whether or not the mail was sent.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "sendSipCancellation_DistMail", "")
        End Try
        Return _strjoinid
    End Function


End Class
