' Sends the two notification mails for an SIP cancellation request and runs two stored-procedure
' lookups, all as members of the partial GetData class. Both mail methods read one row from the
' second table of a DataSet passed in by the caller. They HTML-encode its fields into a
' table-based body and send it through a late-bound CDO.Message configured from appSettings. The
' investor copy carries a Proceed link, while the distributor copy only confirms that the request
' was started. Ktrack_GetMinAmt and DividendSummaryReport each decode a connection string, fill a
' DataSet from a stored procedure and rename its first two tables. Each method catches every
' exception itself and logs it through WriteLog or WriteLog_WithRef instead of throwing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Configuration
Imports System.Linq
Imports System.ServiceModel
Imports System.Text
Imports System.Web
Imports System.Net
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Math
Imports System.Globalization
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Data.SqlTypes

Imports System.Web.HttpContext
Imports Microsoft.Reporting.WebForms
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Net.Mail

Partial Public Class GetData
#Region "Register"

    ''' <summary>
    ''' Builds and sends the investor's authorisation mail for a plan cancellation. Only the first
    ''' row of the second table in dsgetdata is read. attachment, userid, pangno and Os are
    ''' not used here; Fund only goes into the tracking header. No value is ever assigned to the
    ''' return, so callers get Nothing whether or
    ''' not the mail went out.
    ''' </summary>
    Public Function sendSipCancellation_InvMail(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, _
                                    ByVal url As String, ByVal pangno As String, ByVal Os As String, ByVal Fund As String) As String
        Dim ipaddress As String
        Dim investoremail As String
        Dim strHTML As StringBuilder
        Dim distributormail As String
        Dim Emailid As String
        Dim Emailidarr() As String
        Dim Emailidcount As Integer
        Dim custName As String
        Dim entdate As String
        Dim Aname As String
        Dim dd_agent As String
        Dim acno As String

        ' Declared as Object so the CDO COM object is late-bound: the Configuration, Fields, From,
        ' To and Send calls below resolve only at run time, which compiles only with Option Strict
        ' Off.
        Dim myMessage As Object
        Try
            Dim smtpserver As String
            Dim smtpserversysid As String
            Dim smtpserverport As String
            Dim smtpauthenticate As String
            Dim sendusing As String
            Dim smtpUserName As String
            Dim smtpPassword As String
            Dim SenderEmail As String
            Dim ToEmail As String
            Dim Mobilenumber As String
            Dim trtype As String
            Dim scheme As String
            Dim pln As String
            Dim opt As String
            Dim amt As String
            Dim sipFdate As String
            Dim sipTdate As String
            Dim urnnumber As String
            Dim frmEmailid As String
            Dim ihno As String
            Dim fundcode As String
            ipaddress = "notifications@northwind.example"
            ' The SMTP host comes from the Server key. If any of these appSettings keys is
            ' missing, AppSettings returns Nothing and ToString throws, so the Catch logs it and
            ' no mail is sent.
            distributormail = ConfigurationManager.AppSettings("Server").ToString()
            smtpUserName = ConfigurationManager.AppSettings("smtpUserName").ToString()
            smtpPassword = ConfigurationManager.AppSettings("smtpPassword").ToString()
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            strHTML = New StringBuilder
            Dim toclientname As String = ""
            ' Tables(1).Rows(0) needs at least two result tables and one row, or an exception
            ' jumps straight to the Catch. A DBNull lname turns into an empty string here, which
            ' later picks the generic greeting.
            custName = If(dsgetdata.Tables(1).Rows(0)("lname").ToString() <> "", dsgetdata.Tables(1).Rows(0)("lname").ToString(), "")
            ihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            ' DateTime.Parse reads the stored text in the server's current culture. The value is
            ' then written back in invariant culture as day-month-year with a 12-hour clock and
            ' AM/PM. An empty or unparsable entdate throws, and no mail goes out.
            entdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("entdate").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            Aname = dsgetdata.Tables(1).Rows(0)("Aname").ToString()
            dd_agent = dsgetdata.Tables(1).Rows(0)("dd_agent").ToString()
            acno = dsgetdata.Tables(1).Rows(0)("acno").ToString()
            trtype = dsgetdata.Tables(1).Rows(0)("trtype").ToString()
            scheme = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
            pln = dsgetdata.Tables(1).Rows(0)("pln").ToString()
            opt = dsgetdata.Tables(1).Rows(0)("opt").ToString()
            amt = dsgetdata.Tables(1).Rows(0)("amt").ToString()
            ' Start and end dates get the same parse-then-reformat treatment but keep only day,
            ' month and year, so a null fromdt or todate also stops the mail.
            sipFdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("fromdt").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
            sipTdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("todate").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
            urnnumber = dsgetdata.Tables(1).Rows(0)("urnnumber").ToString()
            investoremail = dsgetdata.Tables(1).Rows(0)("email").ToString()
            Mobilenumber = dsgetdata.Tables(1).Rows(0)("mobile").ToString()
            fundcode = Fund
            ' The greeting uses the investor's name when lname has text; otherwise it falls back
            ' to the fixed word Investor.
            If custName <> "" Then
                strHTML.Append("<html><body><table width='85%' ><tr><td>Dear <b>" & HttpUtility.HtmlEncode(custName) & " ,</b></td></tr>")
            Else
                strHTML.Append("<html><body><table width='85%' ><tr><td>Dear <b>Investor ,</b></td></tr>")
            End If
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<tr><td><br></td></tr>")
            strHTML.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Northwind Distributor Services Team!</span> </td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            ' Each database value is passed through HttpUtility.HtmlEncode before it goes into the
            ' body, so characters such as < or & in a name or scheme show as text instead of
            ' changing the markup.
            strHTML.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Distributor has initiated a request to cancel your " & HttpUtility.HtmlEncode(trtype) & ", please check the details below and click on the proceed button for authorising this transaction.</span></td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" & HttpUtility.HtmlEncode(ihno) & "</td></tr>")
            strHTML.Append("<tr><td>Transaction Initiated On</td><td>" & HttpUtility.HtmlEncode(entdate) & "</td></tr>")
            strHTML.Append("<tr><td>Agent Name</td><td>" & HttpUtility.HtmlEncode(Aname) & "</td></tr>")
            strHTML.Append("<tr><td>ARN Code</td><td>" & HttpUtility.HtmlEncode(dd_agent) & "</td></tr>")
            strHTML.Append("<tr><td>Investor Name</td><td>" & HttpUtility.HtmlEncode(custName) & "</td></tr>")
            ' Only the exact text "0" counts as no folio and shows "Yet to be allotted". Any other
            ' value, including an empty string, is printed as it is.
            If acno <> "0" Then
                strHTML.Append("<tr><td>Folio Number</td><td>" & HttpUtility.HtmlEncode(acno) & "</td></tr>")
            Else
                strHTML.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If
            strHTML.Append("<tr><td>Transaction Type</td><td>" & HttpUtility.HtmlEncode(trtype) & "</td></tr>")
            strHTML.Append("<tr><td>From Scheme/Plan</td><td>" & HttpUtility.HtmlEncode(scheme) & " / " & HttpUtility.HtmlEncode(pln) & "</td></tr>")
            ' The amount is printed as stored, with no numeric formatting; a value of 5000.00
            ' appears as "Rs.5000.00 /-".
            strHTML.Append("<tr><td>SIP Amount</td><td>Rs." & HttpUtility.HtmlEncode(amt) & " /- </td></tr>")
            strHTML.Append("<tr><td>SIP Start Date</td><td>" & HttpUtility.HtmlEncode(sipFdate) & "</td></tr>")
            strHTML.Append("<tr><td>SIP End Date</td><td>" & HttpUtility.HtmlEncode(sipTdate) & "</td></tr>")
            strHTML.Append("<tr><td>URN Number</td><td>" & HttpUtility.HtmlEncode(urnnumber) & "</td></tr>")
            strHTML.Append("<tr><td>Investor Contact Details</td><td>" & HttpUtility.HtmlEncode(investoremail) & "</td></tr></table>")
            ' The url parameter becomes the Proceed button's href. HtmlEncode turns & in a query
            ' string into &amp;, which mail clients decode back inside the attribute, so the link
            ' still resolves.
            strHTML.Append("<br><a style='display: block; width: 115px; height: 25px; background: #4E9CAF; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" & HttpUtility.HtmlEncode(url) & "'>Proceed</a>")
            strHTML.Append("<br>&nbsp;")
            strHTML.Append("<br>Regards,")
            strHTML.Append("<br> Northwind Distributor Services")
            strHTML.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & frmEmailid & " for further assistance.</span> ")
            strHTML.Append("</body></html>")


            ' CreateObject needs the CDO.Message COM class registered on the server; if it is not,
            ' the call throws and the failure is only logged.
            myMessage = CreateObject("CDO.Message")
            ' SMTP host, port, send method, authentication mode and credentials are copied as
            ' strings from appSettings. Update() commits these configuration fields and must run
            ' before Send for them to apply.
            With myMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = distributormail
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With
            With myMessage.Fields
                ' The custom tracking header joins a fixed prefix, the method name, fund, folio
                ' and reference with underscores. For example, fund F1, acno 123 and ihno 456 end
                ' the header in "_F1_123_456".
                .Item("urn:schemas:mailheader:X-APIHEADER") = "NorthwindApp_sendSipCancellation_InvMail_" & fundcode & "_" & acno & "_" & ihno
                .Update()
            End With
            With myMessage
                .From = frmEmailid
                ' The recipient is the email column of the row. An empty address makes Send fail,
                ' and that failure lands in the Catch.
                .To = investoremail
                .bcc = "testing@northwind.example,tracking@northwind.example,emailtriggers@northwind.example"
                ' The subject is plain text, so trtype and ihno are not encoded. For trtype SIP
                ' and ihno 456 it reads "Authorization required for  SIP cancellation – Ref 456",
                ' with the two spaces kept from the literal.
                .subject = "Authorization required for  " & trtype & " cancellation – Ref " & ihno
                .htmlBody = strHTML.ToString()
                .Send()
            End With
            ' Dropping the reference lets the COM object be released. This line runs only on
            ' success, because an exception skips it.
            myMessage = Nothing
        Catch ex As Exception
            ' The exception is logged with this method's name and then swallowed, so the caller
            ' cannot tell from the return whether the mail was sent.
            WriteLog(ex.Message(), ex.Source(), DateTime.Now.ToString(), "sendSipCancellation_InvMail", "")
        End Try
    End Function

    ''' <summary>
    ''' Sends the distributor a confirmation that a cancellation request was started, using the same
    ''' row shape as sendSipCancellation_InvMail. attachment, userid, url, pangno and Os are not
    ''' read. There is no Fund parameter and fundcode is never assigned, so the fund part of the
    ''' tracking header is empty. No return value is assigned, so callers always get Nothing.
    ''' </summary>
    Public Function sendSipCancellation_DistMail(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, _
                                    ByVal url As String, Optional ByVal pangno As String = "", Optional ByVal Os As String = "") As String
        Dim ipaddress As String
        Dim investoremail As String
        Dim strHTML As StringBuilder
        Dim distributormail As String
        Dim Emailid As String
        Dim Emailidarr() As String
        Dim Emailidcount As Integer
        Dim custName As String
        Dim entdate As String
        Dim Aname As String
        Dim dd_agent As String
        Dim acno As String

        Dim myMessage As Object
        Try
            Dim smtpserver As String
            Dim smtpserversysid As String
            Dim smtpserverport As String
            Dim smtpauthenticate As String
            Dim sendusing As String
            Dim smtpUserName As String
            Dim smtpPassword As String
            Dim SenderEmail As String
            Dim ToEmail As String
            Dim Mobilenumber As String
            Dim trtype As String
            Dim scheme As String
            Dim pln As String
            Dim opt As String
            Dim amt As String
            Dim sipFdate As String
            Dim sipTdate As String
            Dim urnnumber As String
            Dim frmEmailid As String
            Dim ihno As String
            Dim fundcode As String
            ipaddress = "notifications@northwind.example"
            distributormail = ConfigurationManager.AppSettings("Server").ToString()
            smtpUserName = ConfigurationManager.AppSettings("smtpUserName").ToString()
            smtpPassword = ConfigurationManager.AppSettings("smtpPassword").ToString()
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            strHTML = New StringBuilder
            Dim toclientname As String = ""
            ' Same row requirement as the investor mail: Tables(1) must exist and hold at least
            ' one row, or the Catch logs the error and nothing is sent.
            custName = If(dsgetdata.Tables(1).Rows(0)("lname").ToString() <> "", dsgetdata.Tables(1).Rows(0)("lname").ToString(), "")
            ihno = dsgetdata.Tables(1).Rows(0)("ihno").ToString()
            ' Timestamp and SIP dates are parsed in the current culture and reformatted in
            ' invariant culture, exactly as in the investor mail.
            entdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("entdate").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            Aname = dsgetdata.Tables(1).Rows(0)("Aname").ToString()
            dd_agent = dsgetdata.Tables(1).Rows(0)("dd_agent").ToString()
            acno = dsgetdata.Tables(1).Rows(0)("acno").ToString()
            trtype = dsgetdata.Tables(1).Rows(0)("trtype").ToString()
            scheme = dsgetdata.Tables(1).Rows(0)("scheme").ToString()
            pln = dsgetdata.Tables(1).Rows(0)("pln").ToString()
            opt = dsgetdata.Tables(1).Rows(0)("opt").ToString()
            amt = dsgetdata.Tables(1).Rows(0)("amt").ToString()
            sipFdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("fromdt").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
            sipTdate = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("todate").ToString().Trim()).ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
            urnnumber = dsgetdata.Tables(1).Rows(0)("urnnumber").ToString()
            investoremail = dsgetdata.Tables(1).Rows(0)("email").ToString()
            ' Mobilenumber is filled from the Agentmail column and becomes the To address below.
            ' The investor's email appears only in the detail table.
            Mobilenumber = dsgetdata.Tables(1).Rows(0)("Agentmail").ToString()
            ' The greeting uses the agent name from Aname, or the fixed word Consultant when it is
            ' empty.
            If Aname <> "" Then
                strHTML.Append("<html><body><table width='85%' ><tr><td>Dear <b>" & HttpUtility.HtmlEncode(Aname) & " ,</b></td></tr>")
            Else
                strHTML.Append("<html><body><table width='85%' ><tr><td>Dear <b>Consultant ,</b></td></tr>")
            End If
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<tr><td><br></td></tr>")
            strHTML.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Northwind Distributor Services Team!</span> </td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            ' The body tells the distributor that the client will get an email. That mail is built
            ' by sendSipCancellation_InvMail, not here.
            strHTML.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your request for " & HttpUtility.HtmlEncode(trtype) & " cancellation has been initiated successfully. Your client will receive an email for necessary further action.</span></td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Below are the details of the transaction,</span></td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<tr><td>&nbsp;</td></tr>")
            strHTML.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" & HttpUtility.HtmlEncode(ihno) & "</td></tr>")
            strHTML.Append("<tr><td>Transaction Initiated On</td><td>" & HttpUtility.HtmlEncode(entdate) & "</td></tr>")
            strHTML.Append("<tr><td>Agent Name</td><td>" & HttpUtility.HtmlEncode(Aname) & "</td></tr>")
            strHTML.Append("<tr><td>ARN Code</td><td>" & HttpUtility.HtmlEncode(dd_agent) & "</td></tr>")
            strHTML.Append("<tr><td>Investor Name</td><td>" & HttpUtility.HtmlEncode(custName) & "</td></tr>")
            ' The folio rule is the same as in the investor mail: only the exact text "0" shows
            ' "Yet to be allotted".
            If acno <> "0" Then
                strHTML.Append("<tr><td>Folio Number</td><td>" & HttpUtility.HtmlEncode(acno) & "</td></tr>")
            Else
                strHTML.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If
            strHTML.Append("<tr><td>Transaction Type</td><td>" & HttpUtility.HtmlEncode(trtype) & "</td></tr>")
            strHTML.Append("<tr><td>From Scheme/Plan</td><td>" & HttpUtility.HtmlEncode(scheme) & " / " & HttpUtility.HtmlEncode(pln) & "</td></tr>")
            strHTML.Append("<tr><td>SIP Amount</td><td>Rs." & HttpUtility.HtmlEncode(amt) & " /- </td></tr>")
            strHTML.Append("<tr><td>SIP Start Date</td><td>" & HttpUtility.HtmlEncode(sipFdate) & "</td></tr>")
            strHTML.Append("<tr><td>SIP End Date</td><td>" & HttpUtility.HtmlEncode(sipTdate) & "</td></tr>")
            strHTML.Append("<tr><td>URN Number</td><td>" & HttpUtility.HtmlEncode(urnnumber) & "</td></tr>")
            strHTML.Append("<tr><td>Investor Contact Details</td><td>" & HttpUtility.HtmlEncode(investoremail) & "</td></tr></table>")
            strHTML.Append("<br> &nbsp;")
            strHTML.Append("<br> Regards,")
            strHTML.Append("<br> Northwind Distributor Services")
            strHTML.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & frmEmailid & " for further assistance.</span>")
            strHTML.Append("</body></html>")


            myMessage = CreateObject("CDO.Message")
            ' The CDO configuration is identical to the investor mail, all taken from the same
            ' appSettings keys, and Update() must come before Send.
            With myMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = distributormail
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With
            With myMessage.Fields
                ' Because fundcode is Nothing, which concatenates as an empty string, acno 123 and
                ' ihno 456 give a header ending in "_DistMail__123_456" with a double underscore.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "NorthwindApp_sendSipCancellation_DistMail_" & fundcode & "_" & acno & "_" & ihno
                .Update()
            End With
            With myMessage
                .From = frmEmailid
                ' The distributor mail goes to the Agentmail address. If that column is empty,
                ' Send fails and the error is only logged.
                .To = Mobilenumber
                .bcc = "testing@northwind.example,tracking@northwind.example,emailtriggers@northwind.example"
                ' The subject text is the same as the investor mail's, so both messages for one
                ' request share a subject.
                .subject = "Authorization required for  " & trtype & " cancellation – Ref " & ihno
                .htmlBody = strHTML.ToString()
                .Send()
            End With
            myMessage = Nothing
        Catch ex As Exception
            ' As in the investor mail, the error is logged under this method's name and not
            ' rethrown.
            WriteLog(ex.Message(), ex.Source(), DateTime.Now.ToString(), "sendSipCancellation_DistMail", "")
        End Try
    End Function


    ''' <summary>
    ''' Fetches minimum-amount data for a fund, scheme, transaction type and frequency from the
    ''' ktrack_SIP_STP_SWD_min_amt procedure. On failure it returns the DataSet built by
    ''' GetErrorcode instead of throwing.
    ''' </summary>
    Public Function Ktrack_GetMinAmt(ByVal ReqNo As String, ByVal fund As String, ByVal scheme As String, ByVal trtype As String, ByVal frequency As String, ByVal amt As String, ByVal noofinstallments As String) As DataSet
        Try
            Dim kycAmt As Integer
            ' An empty amt becomes 0. Any other text is converted to Integer at run time, and text
            ' that is not a number throws into the Catch, which then returns the error DataSet.
            kycAmt = If(amt = "", 0, amt)

            Dim encode As New EncodingDecoding
            Dim sqlConn As SqlClient.SqlConnection
            Dim sqlDa As SqlClient.SqlDataAdapter
            Dim dsRtas As DataSet
            dsRtas = New DataSet
            Dim sqlCmd As New SqlClient.SqlCommand

            Dim conString As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()


            ' The connection string read from appSettings is passed through
            ' TamperProofStringDecode with the fixed name KBCONSTR before use. A missing key makes
            ' ToString throw before any database work.
            sqlConn = New SqlClient.SqlConnection(TamperProofStringDecode(conString, "KBCONSTR"))

            ' The adapter runs the stored procedure. Fill opens the connection itself and closes
            ' it again afterwards, so there is no explicit Open or Close.
            sqlDa = New SqlClient.SqlDataAdapter("ktrack_SIP_STP_SWD_min_amt", sqlConn)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure

            ' The sized VarChar parameters truncate longer input: fund, scheme and trtype are cut
            ' to 10 characters and frequency to 25.
            sqlDa.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            sqlDa.SelectCommand.Parameters.Add("@scheme", SqlDbType.VarChar, 10).Value = scheme
            sqlDa.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 10).Value = trtype
            sqlDa.SelectCommand.Parameters.Add("@frequency", SqlDbType.VarChar, 25).Value = frequency
            ' The Integer kycAmt is bound to an unsized VarChar parameter, so the procedure
            ' receives the number as text, for example 0 when amt was empty.
            sqlDa.SelectCommand.Parameters.Add("@amt", SqlDbType.VarChar).Value = kycAmt
            sqlDa.SelectCommand.Parameters.Add("@inst", SqlDbType.VarChar).Value = noofinstallments
            ' CommandTimeout is in seconds, so this query may run for up to 1000 seconds before
            ' the Catch sees a timeout.
            sqlDa.SelectCommand.CommandTimeout = 1000
            sqlDa.Fill(dsRtas)

            ' The first result table is always named Dtinformation and the second, if present,
            ' DtData. A third table keeps the default name Table2, and a result with no tables
            ' makes Tables(0) throw into the Catch.
            If dsRtas.Tables.Count > 1 Then
                dsRtas.Tables(0).TableName = "Dtinformation"
                dsRtas.Tables(1).TableName = "DtData"
            Else
                dsRtas.Tables(0).TableName = "Dtinformation"

            End If
            Return dsRtas
        Catch ex As Exception
            ' The reference string records every input for the log. amt is the original text, not
            ' the converted kycAmt.
            Dim ref As String = "Fund=" + fund + ",Scheme=" + scheme + ",Trtype=" + trtype + ",Frequency=" + frequency + ",Amt=" + amt + ",Inst=" + noofinstallments
            WriteLog_WithRef(ReqNo, ex.Message(), ex.Source(), DateTime.Now.ToString(), "ktrack_SIP_STP_SWD_min_amt", ref)
            ' The message passed to GetErrorcode starts with ReqNo directly, with no separator, so
            ' ReqNo R1 gives "R1Error occured while processing the Request".
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Runs the Set_DividentSummary procedure for a PAN, date range, caller IP and period. It
    ''' returns the filled DataSet, or GetErrorcode's DataSet after logging on failure.
    ''' </summary>
    Public Function DividendSummaryReport(ByVal ReqNo As String, ByVal pan As String, ByVal fromdate As String, ByVal todate As String, ByVal ip As String, ByVal period As String) As DataSet
        Try
            Dim encode As New EncodingDecoding
            Dim sqlConn As SqlClient.SqlConnection
            Dim sqlDa As SqlClient.SqlDataAdapter
            Dim dsRtas As DataSet
            dsRtas = New DataSet
            Dim sqlCmd As New SqlClient.SqlCommand

            ' This method reads the mfdweb key, not KARVYMFS, and decodes it the same way with the
            ' KBCONSTR name.
            Dim conString As String = ConfigurationManager.AppSettings("mfdweb").ToString()


            sqlConn = New SqlClient.SqlConnection(TamperProofStringDecode(conString, "KBCONSTR"))

            sqlDa = New SqlClient.SqlDataAdapter("Set_DividentSummary", sqlConn)
            sqlDa.SelectCommand.CommandType = CommandType.StoredProcedure

            ' PAN is cut to 100 characters and the IP to 500.
            sqlDa.SelectCommand.Parameters.Add("@Pan", SqlDbType.VarChar, 100).Value = pan
            ' Both dates are sent as unsized VarChar text with no parsing here, so whatever format
            ' the caller uses is what the procedure has to read.
            sqlDa.SelectCommand.Parameters.Add("@Fromdate", SqlDbType.VarChar).Value = fromdate
            sqlDa.SelectCommand.Parameters.Add("@Todate", SqlDbType.VarChar).Value = todate
            sqlDa.SelectCommand.Parameters.Add("@IP_Address", SqlDbType.VarChar, 500).Value = ip
            ' Period is sized to one character, so only its first character reaches the procedure;
            ' M passes whole, while MY is sent as M.
            sqlDa.SelectCommand.Parameters.Add("@Period", SqlDbType.VarChar, 1).Value = period
            ' Same 1000-second timeout as Ktrack_GetMinAmt.
            sqlDa.SelectCommand.CommandTimeout = 1000
            sqlDa.Fill(dsRtas)

            ' The table naming follows the same rule as Ktrack_GetMinAmt: Dtinformation first,
            ' DtData second if it exists, and an empty result throws into the Catch.
            If dsRtas.Tables.Count > 1 Then
                dsRtas.Tables(0).TableName = "Dtinformation"
                dsRtas.Tables(1).TableName = "DtData"
            Else
                dsRtas.Tables(0).TableName = "Dtinformation"

            End If
            Return dsRtas
        Catch ex As Exception
            ' The log reference holds every input, including the caller IP, as concatenated
            ' name=value pairs.
            Dim ref As String = "Pan=" + pan + ",Fromdate=" + fromdate + ",Todate=" + todate + ",Ip=" + ip + ",Period=" + period
            WriteLog_WithRef(ReqNo, ex.Message(), ex.Source(), DateTime.Now.ToString(), "Set_DividentSummary", ref)
            ' The error DataSet uses code 100 and a message prefixed with ReqNo, the same as the
            ' minimum-amount lookup.
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally

        End Try
    End Function

#End Region
End Class
