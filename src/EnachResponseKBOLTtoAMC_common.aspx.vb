Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Web
Imports System.IO
Imports System.Text

Partial Class EnachResponse_Common
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One instance lives for the page request and is shared by every method below. They use it for
    ''' the UMRN update, the mandate fetch, the gateway log, connection-string decoding and error
    ''' logging.
    ''' </summary>
    Dim obj1 As New ValneTia.GetData
    Dim objDecode As New ValneTia.EncodingDecoding
    ''' <summary>
    ''' Handles the gateway's return to this page. It reads the pipe-delimited "msg" value and takes
    ''' field 14 as the status. That status picks the success or failure panel. On success it stores
    ''' the UMRN and mails both the investor and the distributor. Both branches end by recording the
    ''' raw message through Emandate_BilldeskLog. An exception is caught below rather than leaving
    ''' the method, and that block still shows the failure panel and writes the gateway log when a
    ''' message was read.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim msg As String = ""
        Dim ihno As String = ""
        Dim urn As String = ""
        Dim customerID As String = ""
        Dim logged As Boolean = False

        Try
            ' All three panels start hidden. Each branch then adds "display" again for the panel
            ' it shows, and Style.Add replaces the earlier value for the same key.
            divSucess.Style.Add("display", "none")
            divDetails.Style.Add("display", "none")
            divFailure.Style.Add("display", "none")

            ''BDK REQUEST
            msg = Request.Item("msg").ToString
            ' If the request has no "msg" value, the ToString on the previous line throws before
            ' msg is assigned. The Catch block then sees msg as "" and only writes the error log.
            ' The raw message is written to its own log file before any field is split out, so it
            ' is kept even if a later index is out of range.
            WriteLog_WithRef_webhook("11", msg, msg, Now.Date.ToString, "", "")

            Dim invdistflag As String = ""

            ' ihno takes field 14 only when that field is non-empty and IsGenuineEnachResponse
            ' accepts the whole message. Otherwise ihno stays "" and the page falls into the
            ' failure branch. A message with fewer than 15 fields throws IndexOutOfRangeException
            ' here, and the Catch block then shows the failure panel.
            If Not msg.Split("|")(14) = "" AndAlso New SHASample().IsGenuineEnachResponse(msg) Then
                ihno = msg.Split("|")(14)
            End If
            ' Field 1 is the customer reference. It is the key for the lookups, the UMRN update
            ' and the logs below. When it is blank, customerID stays "".
            If Not msg.Split("|")(1) = "" Then
                customerID = msg.Split("|")(1)
            End If

            ' The guard tests field 1 but reads field 15. So the UMRN is taken whenever a customer
            ' reference is present, and a message with fewer than 16 fields throws at this point.
            If Not msg.Split("|")(1) = "" Then
                urn = msg.Split("|")(15)
            End If

            ' getdata will hold the mandate record that both confirmation mails read from
            ' Tables(1).Rows(0). ds holds the result of getInvdistflagDetails.
            Dim getdata As New DataSet
            Dim ds As New DataSet
            ' This lookup runs before branching so that the failure branch can still show the
            ' initiated reference number without querying again.
            ds = getInvdistflagDetails(customerID)
            '''''''' Response Handling bdk start
            If ihno = "0300" Then
                WriteLog_WithRef_webhook_TalteviaEnach("11", msg, msg, Now.Date.ToString, customerID, ihno)

                divSucess.Style.Add("display", "true")
                divFailure.Style.Add("display", "none")
                divDetails.Style.Add("display", "none")


                lblReferNo.InnerText = customerID + "(UMRN NO : " + urn + ")"
                lblumrn.InnerText = urn
                obj1.fun_UpdateuEnachUMRNno(customerID, urn, "")


                ' Both mails read this DataSet by index and expect at least two tables, with a
                ' first row in the second one.
                getdata = obj1.fun_getEmandatedata("", customerID)
                If getdata.Tables(1).Columns.Contains("branch") Then
                    Dim branch As String = getdata.Tables(1).Rows(0)("branch").ToString()
                    ' Only branch "KW99" shows the back button and div2. The button's click is
                    ' handled by btnback_Click.
                    If branch.Trim() = "KW99" Then
                        btnback.Visible = True
                        div2.Style.Add("display", "true")
                    End If
                End If

                ds = getInvdistflagDetails(customerID)

                ' Checking both the table count and the row count means an error result, or an
                ' empty lookup, leaves the defaults in place instead of throwing.
                If ds.Tables.Count > 1 AndAlso ds.Tables(1).Rows.Count > 0 Then
                    If ds.Tables(1).Columns.Contains("Invdistflag") Then
                        invdistflag = ds.Tables(1).Rows(0)("Invdistflag").ToString()
                    End If
                End If

                If ds.Tables.Count > 1 AndAlso ds.Tables(1).Rows.Count > 0 Then
                    If ds.Tables(1).Columns.Contains("en_initiated_ihno") Then
                        lblReferNo.InnerText = ds.Tables(1).Rows(0)("en_initiated_ihno").ToString()
                    End If
                End If

                ' Both mails get the fixed flag "M", which picks the sender-address key and the
                ' sign-off inside each function. Each function catches and logs its own errors, so
                ' a failed investor mail does not stop the distributor mail.
                eNachRegistrationConfirmationMailToInvestor(getdata, "", "M")
                eNachRegistrationConfirmationMailToDistributor(getdata, "", "M")

            Else
                ' The failure path logs the same fields as the success path, so the two can be
                ' told apart only by the status in the last slot.
                WriteLog_WithRef_webhook_TalteviaEnach("11", msg, msg, Now.Date.ToString, customerID, ihno)
                divSucess.Style.Add("display", "none")
                divFailure.Style.Add("display", "true")
                divDetails.Style.Add("display", "none")

                lblError.InnerText = msg.Split("|")(24)

                If ds.Tables.Count > 1 AndAlso ds.Tables(1).Rows.Count > 0 Then
                    If ds.Tables(1).Columns.Contains("en_initiated_ihno") Then
                        lblRefNo.InnerText = ds.Tables(1).Rows(0)("en_initiated_ihno").ToString()
                    End If
                End If
            End If

            ' Written for both outcomes with the raw message, customer reference and status.
            ' logged is set only after this returns, so a throw here leaves it False for the Catch
            ' block.
            obj1.Emandate_BilldeskLog("", "", msg, "", "", customerID, ihno)
            logged = True

            'Call descrition log table
            WriteLog_WithRef_webhook("11", msg, msg, Now.Date.ToString, "", "")

        Catch ex As Exception
            ' If the request had no message, msg is still "". In that case only this error log is
            ' written: no panel change and no gateway log follow.
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString, "Pageload EnachResponse", msg)
            If msg <> "" Then
                If divSucess.Style("display") <> "true" Then
                    divFailure.Style.Add("display", "true")
                End If
                If Not logged Then obj1.Emandate_BilldeskLog("", "", msg, "", "", customerID, ihno)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes one entry to a new file under LogFileBilldesk in the application base directory,
    ''' creating the folder on first use. Callers pass the raw message as both ErrDesc and ErrSrc.
    ''' They pass the day as a string, which VB converts to the DateTime parameter, so "Other Info"
    ''' shows that day at midnight while "Error Date" shows the current time.
    ''' </summary>
    Public Sub WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ErrIn As String, ByVal callid As String)
        If Not System.IO.Directory.Exists((System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")) Then
            System.IO.Directory.CreateDirectory((System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk"))
        End If
        ' The name is "ErrorFile", then a 15-character stamp from "ddMMMyyyyhhmmss" (12-hour
        ' clock, no AM/PM marker), then "_" and a 32-hex-digit GUID in "N" format. So calls in the
        ' same second, or twelve hours apart, still get distinct files.
        Dim filePath As String = System.AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\" & "ErrorFile" & System.DateTime.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log"
        ' Because the name is new every time, AppendText always creates the file. The single
        ' WriteLine then goes to it and the writer is closed.
        Dim sw As StreamWriter = File.AppendText(filePath)
        Dim str As New StringBuilder("")
        str.Append("Error Date      :" & vbTab & Now & vbNewLine)
        str.Append("Module          :DATALAYER" & vbNewLine)
        str.Append("User Reqrefno   :" & Reqrefno & vbNewLine)
        str.Append("User Info       :" & ErrDesc & vbNewLine)
        str.Append("Error Desc      :" & ErrSrc & vbNewLine)
        str.Append("Other Info      :" & DateTime & vbNewLine)
        str.Append("Error In        :" & ErrIn & vbNewLine)
        str.Append("Parameter Info  :" & callid & vbNewLine)
        str.Append("*********************************************************************")
        sw.WriteLine(str.ToString)
        sw.Close()
        If sw Is Nothing Then
            sw.Close()
            sw = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same folder, file naming and entry layout as the logger above, but with a different file
    ''' prefix. Page_Load passes the customer reference in the ihno slot and the gateway status as
    ''' callid.
    ''' </summary>
    Public Sub WriteLog_WithRef_webhook_TalteviaEnach(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ihno As String, ByVal callid As String)
        If Not System.IO.Directory.Exists((System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")) Then
            System.IO.Directory.CreateDirectory((System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk"))
        End If
        Dim filePath As String = System.AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\" & "TalteviaEnachLog" & System.DateTime.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log"
        Dim sw As StreamWriter = File.AppendText(filePath)
        Dim str As New StringBuilder("")
        str.Append("Error Date      :" & vbTab & Now & vbNewLine)
        str.Append("Module          :DATALAYER" & vbNewLine)
        str.Append("User Reqrefno   :" & Reqrefno & vbNewLine)
        str.Append("User Info       :" & ErrDesc & vbNewLine)
        str.Append("Error Desc      :" & ErrSrc & vbNewLine)
        str.Append("Other Info      :" & DateTime & vbNewLine)
        str.Append("Error In        :" & ihno & vbNewLine)
        str.Append("Parameter Info  :" & callid & vbNewLine)
        str.Append("*********************************************************************")
        sw.WriteLine(str.ToString)
        sw.Close()
        If sw Is Nothing Then
            sw.Close()
            sw = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the investor confirmation as HTML from Tables(1).Rows(0) of the mandate DataSet and
    ''' sends it through CDO with SMTP settings from appSettings. Any error is caught and logged as
    ''' "send_InvMail_enach", so Page_Load carries on to the distributor mail; this includes a
    ''' missing setting, a missing row or column, an unparseable en_entdt or a failed send.
    ''' </summary>
    Function eNachRegistrationConfirmationMailToInvestor(dsgetdata As DataSet, attachment As String, invdistflag As String) As String
        Dim frmemail As String
        Dim toemail As String
        Dim fldmandateid As String
        Dim fldacno As String
        Dim fldiin As String
        Dim fldfolio As String
        Dim fldfromdate As String
        Dim fldtodate As String
        Dim fldamount As String
        Dim fldmailSent As String = ""
        Dim fldaccno As String
        Dim msgbody As New System.Text.StringBuilder
        Dim max_draw As String
        Dim bseurl As String
        Dim hdnotp As String
        Dim mphno As String
        Dim email As String
        Dim strDecode As String
        Dim flag As String
        Dim fielddetails, ihno, UMRNNo As String
        Dim Fund_SCHP_ISIN_name, Fundname, SchName, register As String
        Dim SchUrl, IssuSchUrl, Tr1, rd1, tdcell1, InvestorEmail, td3, td4, fundPrtName, InvestorName, uid, scheme, SchemeName As String
        Dim [Declare] As String
        Dim hdnIssuCode, hdnIssuAMCID, hdnTrxnNo, hdnEmailId, hdnMailSentFlag As String
        Dim mandateid As String
        Dim entdt As DateTime
        Dim DeliveryNotificationOptions As String

        Dim msg As New MailMessage
        Dim smtp As New SmtpClient

        strDecode = HttpUtility.UrlDecode(strDecode)
        fundPrtName = ""
        InvestorEmail = ""
        Dim msgSubject As String = ""
        Dim msgHeader As String = ""
        Dim innervar As String = ""
        Dim toEmailIDs As String = ""
        Dim bccEmailIDs As String = ""
        Dim AttachFile As String = attachment
        Dim mobileno As String = ""
        Dim mailsendingstage As String = ""
        Dim MailSending_flag As String = ""
        Dim MailSending_status As String = ""
        Dim hdnfundname As String = ""

        Try
            ' Each setting is read with ToString, so a key missing from appSettings throws
            ' NullReferenceException, and the mail is skipped by the Catch.
            Dim SMTPServer As String = ConfigurationManager.AppSettings("Server").ToString()
            Dim smtpUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim smtpPassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim smtpserverport As String = ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Dim BrokerID As String = ""
            Dim frommailid As String = "noreply@registrar.example"

            Dim frmEmailid As String = ""
            ' The flag, upper-cased so "m" acts like "M", picks the appSettings key for the sender
            ' address. A value other than I, A, W, K, G, M or "" leaves the sender as "".
            If invdistflag.ToUpper() = "I" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()

            ElseIf invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()

            ElseIf invdistflag.ToUpper() = "K" Then

                frmEmailid = ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString()

            ElseIf invdistflag.ToUpper() = "G" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()

            ElseIf invdistflag.ToUpper() = "M" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor_Taltevia").ToString()

            ElseIf invdistflag.ToUpper() = "" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()

            End If
            ' This one key supplies the blind-copy addresses for every flag.
            Dim bccemailid As String = ConfigurationManager.AppSettings("TalteviaBccMailids").ToString()

            Dim refno As String = ""
            Dim strTo As String
            Dim bankname As String
            Dim hdnfundid As String
            Dim hdnSip_start_date As String
            Dim distname As String
            Dim hdnfolio As String
            Dim hdnpan As String
            Dim distportalname As String = ""
            Dim fieldamc As String = ""

            Dim hdnEmailInv As String
            Dim mandtid As String
            Dim hdnAmount As String
            Dim hdnMandateid As String
            Dim hdntranxdate As String
            Dim startdate As String
            Dim enddate As String
            Dim instamount As String
            ' Every value below comes from the first row of the second table. An empty table
            ' throws on Rows(0), and a column the result lacks throws ArgumentException; both are
            ' caught at the end.
            Dim hdnInvName As String = CStr(If(dsgetdata.Tables(1).Rows(0)("en_customername").ToString <> "", dsgetdata.Tables(1).Rows(0)("en_customername").ToString, ""))
            Dim hdnpassportNo As String = ""

            Dim Bankacno As String
            Dim maskdigitsbankacno As String
            hdnpan = dsgetdata.Tables(1).Rows(0)("en_pan").ToString
            Bankacno = dsgetdata.Tables(1).Rows(0)("en_BankId").ToString

            hdnfolio = dsgetdata.Tables(1).Rows(0)("en_Accountnumber").ToString

            startdate = dsgetdata.Tables(1).Rows(0)("en_StartDate").ToString
            hdnSip_start_date = startdate

            enddate = dsgetdata.Tables(1).Rows(0)("en_EndDate").ToString
            instamount = dsgetdata.Tables(1).Rows(0)("en_SIAmount").ToString
            mandateid = dsgetdata.Tables(1).Rows(0)("en_umrn").ToString

            ihno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
            ' en_entdt must parse under the server's current culture, or DateTime.Parse throws and
            ' no mail is sent. The formatted copy uses the invariant culture with a 12-hour clock,
            ' so 14:05 becomes "02:05:00 PM".
            entdt = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("en_entdt").ToString.Trim())
            hdntranxdate = entdt.ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            hdnEmailInv = dsgetdata.Tables(1).Rows(0)("en_email").ToString
            Dim hdnphone As String = dsgetdata.Tables(1).Rows(0)("en_contact").ToString
            distname = dsgetdata.Tables(1).Rows(0)("agent_name").ToString
            fldacno = dsgetdata.Tables(1).Rows(0)("en_acno").ToString
            frmemail = frmEmailid

            ' When en_customername is empty, the greeting falls back to "Investor".
            If hdnInvName <> "" Then
                msgbody.Append("<html><br>Dear <b>" & hdnInvName & " ,</b>")
            Else
                msgbody.Append("<html><br>Dear <b>Investor</b>")
            End If

            Dim Msg_enachsuccess_investor As String = ""
            msgbody.Append("<tr><td><br></td><td>&nbsp;</td></tr>")
            msgbody.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>We would like to inform you that your eNACH registration done successfully at your bank. You can now start investing using eNACH.</style></span></b>")
            msgbody.Append("<br/>")
            msgbody.Append("<br/>")
            msgbody.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Please quote the below Paymode Type for all future transactions in below List of fund houses using eNACH.</style></span></b>")
            msgbody.Append("<tr><td><br></td><td>&nbsp;</td></tr>")
            msgbody.Append("<table width='65%' border='1'>")
            msgbody.Append("<tr><td>Registration Reference Number</td><td>" + ihno + "</td></tr>")
            msgbody.Append("<tr><td>Folio Number</td><td>" + fldacno + "</td></tr>")
            msgbody.Append("<tr><td>Investor Name</td><td>" + hdnInvName + "</td></tr>")
            msgbody.Append("<tr><td>Distributor Name</td><td>" + distname + "</td></tr>")
            msgbody.Append("<tr><td>PAN Number</td><td>" + hdnpan + "</td></tr>")
            ' The "Bank Name" row is filled from the en_BankId column.
            msgbody.Append("<tr><td>Bank Name</td><td>" + Bankacno + "</td></tr>")
            msgbody.Append("<tr><td>eNACH Start Date</td><td>" + startdate + "</td></tr>")
            msgbody.Append("<tr><td>eNACH End Date</td><td>" + enddate + "</td></tr>")
            msgbody.Append("<tr><td>Mobile Number</td><td>" + hdnphone + "</td></tr>")
            msgbody.Append("<tr><td>Email</td><td>" + hdnEmailInv + "</td></tr>")
            msgbody.Append("<tr><td>Transaction Limit Amount</td><td> Rs." + instamount + "/- </td></tr>")
            msgbody.Append("<tr><td>UMRN No</td><td>" + mandateid + "</td></tr>")
            msgbody.Append("<tr><td>Pay Mode Type</td><td>eNACH</td></tr></table>")
            msgbody.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>For any further assistance please get in touch with your Distributor" + distname + ".</span> ")
            msgbody.Append("<br>&nbsp;")

            ' "M" gets "Warm Regards," and every other flag gets "Regards,". The team line below
            ' also depends on the flag, and a flag outside the listed values gets no team line.
            If invdistflag.ToUpper() = "M" Then
                msgbody.Append("<br>Warm Regards,")
            Else
                msgbody.Append("<br>Regards,")
            End If

            If invdistflag.ToUpper() = "I" Or invdistflag.ToUpper() = "K" Then
                msgbody.Append("<br> NorvaNix Team")
            ElseIf invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then
                msgbody.Append("<br> NorvaNix Distributor Services")
            ElseIf invdistflag.ToUpper() = "G" Then
                msgbody.Append("<br> KBOLT GO Team")
            ElseIf invdistflag.ToUpper() = "M" Then
                msgbody.Append("<br> Team-Investor Relations")
            ElseIf invdistflag.ToUpper() = "" Then
                msgbody.Append("<br> NorvaNix Distributor Services")
            End If
            msgbody.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  customercare@fundhouse.example for further assistance.</span> ")

            msgbody.Append("</body></html>")
            ' CDO.Message is created late-bound through COM, so its members are resolved only at
            ' run time. The configuration fields set next take effect only when Update is called.
            Dim cdoMessage As [Object] = CreateObject("CDO.Message")
            With cdoMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = SMTPServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With

            With cdoMessage.Fields
                ' fielddetails is never assigned, so it adds an empty segment. For example, folio
                ' "F1" and ihno "R9" give "enach_invmail__F1_R9".
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" + fielddetails + "_" + hdnfolio + "_" + ihno
                .Update()
            End With

            cdoMessage.From = frmEmailid
            ' Addressed to the investor's en_email. The distributor function sends to agentemail
            ' instead.
            cdoMessage.To = hdnEmailInv
            cdoMessage.bcc = bccemailid
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                refno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                ihno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
            End If
            ' The subject carries only the PAN, so the investor and distributor mails share the
            ' same subject.
            cdoMessage.subject = "Your eNACH Registration Confirmation under PAN : " + hdnpan
            cdoMessage.htmlBody = msgbody.ToString()
            cdoMessage.Send()
            ' msg is a fresh MailMessage that is never sent, so this reads its default, None,
            ' which VB turns into "0". The rename therefore runs after each successful send and
            ' renames the caller's tables in place.
            DeliveryNotificationOptions = msg.DeliveryNotificationOptions
            If DeliveryNotificationOptions = "0" Then 'DeliveryNotificationOptions.None
                ' Renaming does not disturb the distributor mail that Page_Load sends next with
                ' the same DataSet, because that function reads tables by index.
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If

            End If
            cdoMessage = Nothing
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "send_InvMail_enach", "")
        End Try
        Return flag
    End Function

    ''' <summary>
    ''' Sends the partner confirmation. It uses the same settings, data row, CDO setup and error
    ''' handling as the investor mail. It goes to the agentemail column, adds a masked account row
    ''' and leaves out the contact-your-distributor line.
    ''' </summary>
    Function eNachRegistrationConfirmationMailToDistributor(dsgetdata As DataSet, attachment As String, invdistflag As String) As String
        Dim frmemail As String
        Dim toemail As String
        Dim fldmandateid As String
        Dim fldacno As String
        Dim fldiin As String
        Dim fldfolio As String
        Dim fldfromdate As String
        Dim fldtodate As String
        Dim fldamount As String
        Dim fldmailSent As String = ""
        Dim fldaccno As String
        Dim msgbody As New System.Text.StringBuilder
        Dim max_draw As String
        Dim bseurl As String
        Dim hdnotp As String
        Dim mphno As String
        Dim email As String
        Dim strDecode As String
        Dim flag As String
        Dim fielddetails, ihno, UMRNNo As String
        Dim Fund_SCHP_ISIN_name, Fundname, SchName, register As String
        Dim SchUrl, IssuSchUrl, Tr1, rd1, tdcell1, InvestorEmail, td3, td4, fundPrtName, InvestorName, uid, scheme, SchemeName As String
        Dim [Declare] As String
        Dim hdnIssuCode, hdnIssuAMCID, hdnTrxnNo, hdnEmailId, hdnMailSentFlag As String
        Dim mandateid As String
        Dim entdt As DateTime
        Dim DeliveryNotificationOptions As String

        Dim msg As New MailMessage
        Dim smtp As New SmtpClient

        strDecode = HttpUtility.UrlDecode(strDecode)
        fundPrtName = ""
        InvestorEmail = ""
        Dim msgSubject As String = ""
        Dim msgHeader As String = ""
        Dim innervar As String = ""
        Dim toEmailIDs As String = ""
        Dim bccEmailIDs As String = ""
        Dim AttachFile As String = attachment
        Dim mobileno As String = ""
        Dim mailsendingstage As String = ""
        Dim MailSending_flag As String = ""
        Dim MailSending_status As String = ""
        Dim hdnfundname As String = ""

        Try
            Dim SMTPServer As String = ConfigurationManager.AppSettings("Server").ToString()
            Dim smtpUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim smtpPassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim smtpserverport As String = ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Dim BrokerID As String = ""
            Dim frommailid As String = "noreply@registrar.example"

            Dim frmEmailid As String = ""
            If invdistflag.ToUpper() = "I" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()

            ElseIf invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()

            ElseIf invdistflag.ToUpper() = "K" Then

                frmEmailid = ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString()

            ElseIf invdistflag.ToUpper() = "G" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()

            ElseIf invdistflag.ToUpper() = "M" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor_Taltevia").ToString()

            ElseIf invdistflag.ToUpper() = "" Then

                frmEmailid = ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()

            End If

            Dim bccemailid As String = ConfigurationManager.AppSettings("TalteviaBccMailids").ToString()
            Dim refno As String = ""
            Dim strTo As String
            Dim bankname As String
            Dim hdnfundid As String
            Dim hdnSip_start_date As String
            Dim distname As String
            Dim hdnfolio As String
            Dim hdnpan As String
            Dim distportalname As String = ""
            Dim fieldamc As String = ""

            Dim hdnEmailInv As String
            Dim mandtid As String
            Dim hdnAmount As String
            Dim hdnMandateid As String
            Dim hdntranxdate As String
            Dim startdate As String
            Dim enddate As String
            Dim instamount As String
            Dim hdnInvName As String = CStr(If(dsgetdata.Tables(1).Rows(0)("en_customername").ToString <> "", dsgetdata.Tables(1).Rows(0)("en_customername").ToString, ""))
            Dim hdnpassportNo As String = ""

            Dim Bankacno As String
            Dim maskdigitsbankacno As String
            hdnpan = dsgetdata.Tables(1).Rows(0)("en_pan").ToString
            Bankacno = dsgetdata.Tables(1).Rows(0)("en_BankId").ToString

            hdnfolio = dsgetdata.Tables(1).Rows(0)("en_Accountnumber").ToString

            startdate = dsgetdata.Tables(1).Rows(0)("en_StartDate").ToString
            hdnSip_start_date = startdate

            enddate = dsgetdata.Tables(1).Rows(0)("en_EndDate").ToString
            instamount = dsgetdata.Tables(1).Rows(0)("en_SIAmount").ToString
            mandateid = dsgetdata.Tables(1).Rows(0)("en_umrn").ToString

            distname = dsgetdata.Tables(1).Rows(0)("agent_name").ToString
            distportalname = dsgetdata.Tables(1).Rows(0)("agentemail").ToString
            ihno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
            entdt = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("en_entdt").ToString.Trim())
            hdntranxdate = entdt.ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            hdnEmailInv = dsgetdata.Tables(1).Rows(0)("en_email").ToString
            Dim hdnphone As String = dsgetdata.Tables(1).Rows(0)("en_contact").ToString

            fldacno = dsgetdata.Tables(1).Rows(0)("en_acno").ToString
            frmemail = frmEmailid
            msgbody.Append("<html><br>Dear <b>Partner ,</b>")
            msgbody.Append("<tr><td><br></td><td>&nbsp;</td></tr>")
            msgbody.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Thank you for Initiating eNACH Registration, Investor approved the eNACH Registration initiated by you.</style></span></b>")
            msgbody.Append("<br/>")
            msgbody.Append("<br/>")
            msgbody.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Please find the transaction summary below.</style></span></b>")
            msgbody.Append("<tr><td><br></td><td>&nbsp;</td></tr>")
            msgbody.Append("<table width='65%' border='1'>")
            msgbody.Append("<tr><td>Registration Reference Number</td><td>" + ihno + "</td></tr>")
            msgbody.Append("<tr><td>Folio Number</td><td>" + fldacno + "</td></tr>")
            msgbody.Append("<tr><td>Investor Name</td><td>" + hdnInvName + "</td></tr>")
            msgbody.Append("<tr><td>Distributor Name</td><td>" + distname + "</td></tr>")
            msgbody.Append("<tr><td>PAN Number</td><td>" + hdnpan + "</td></tr>")
            msgbody.Append("<tr><td>Bank Name</td><td>" + Bankacno + "</td></tr>")
            ' Masks everything but the last four characters of en_Accountnumber, e.g.
            ' "123456789012" gives "xxxxxxxx9012". A value shorter than four characters makes
            ' Substring throw, and the Catch logs it, so this mail is not sent.
            maskdigitsbankacno = "xxxxxxxx" + hdnfolio.Substring(hdnfolio.Length - 4, 4)
            msgbody.Append("<tr><td>Bank A.C No</td><td>" + maskdigitsbankacno + "</td></tr>")
            msgbody.Append("<tr><td>eNACH Start Date</td><td>" + startdate + "</td></tr>")
            msgbody.Append("<tr><td>eNACH End Date</td><td>" + enddate + "</td></tr>")
            msgbody.Append("<tr><td>Mobile Number</td><td>" + hdnphone + "</td></tr>")
            msgbody.Append("<tr><td>Email</td><td>" + hdnEmailInv + "</td></tr>")
            msgbody.Append("<tr><td>Transaction Limit Amount</td><td> Rs." + instamount + "/- </td></tr>")
            msgbody.Append("<tr><td>UMRN No</td><td>" + mandateid + "</td></tr>")
            msgbody.Append("<tr><td>Pay Mode Type</td><td>eNACH</td></tr></table>")
            msgbody.Append("<br>&nbsp;")

            If invdistflag.ToUpper() = "M" Then
                msgbody.Append("<br>Warm Regards,")
            Else
                msgbody.Append("<br>Regards,")
            End If

            If invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Or invdistflag.ToUpper() = "" Then
                msgbody.Append("<br> NorvaNix Distributor Services")
            ElseIf invdistflag.ToUpper() = "M" Then
                msgbody.Append("<br> Team-Investor Relations")
            ElseIf invdistflag.ToUpper() = "G" Then
                msgbody.Append("<br> KBOLT GO Team")
            End If
            msgbody.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  customercare@fundhouse.example for further assistance.</span> ")
            msgbody.Append("</body></html>")
            Dim cdoMessage As [Object] = CreateObject("CDO.Message")
            With cdoMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = SMTPServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With

            With cdoMessage.Fields
                ' The custom header uses the same "enach_invmail_" prefix and empty middle segment
                ' as the investor mail.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" + fielddetails + "_" + hdnfolio + "_" + ihno
                .Update()
            End With

            cdoMessage.From = frmEmailid
            cdoMessage.To = distportalname
            cdoMessage.bcc = bccemailid
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                refno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                ihno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString
            End If
            cdoMessage.subject = "Your eNACH Registration Confirmation under PAN : " + hdnpan
            cdoMessage.htmlBody = msgbody.ToString()
            cdoMessage.Send()
            DeliveryNotificationOptions = msg.DeliveryNotificationOptions
            ' Same default-value check and in-place table rename as the investor mail. Here it
            ' runs after Page_Load's last use of the DataSet.
            If DeliveryNotificationOptions = "0" Then 'DeliveryNotificationOptions.None
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            End If
            cdoMessage = Nothing
        Catch ex As Exception
            ' Logged under the same label as the investor mail, so the two are told apart only by
            ' the exception text.
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "send_InvMail_enach", "")
        End Try
        Return flag
    End Function


    Function getInvdistflagDetails(ihno As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim objCmd As New SqlCommand
            Dim strEncrptConn As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim strconn As New SqlConnection(obj1.TamperProofStringDecode(strEncrptConn, "KBCONSTR"))
            Dim Adpt As New SqlDataAdapter("ktrack_get_enachbilldeskvalues_response_taltevia", strconn)
            Adpt.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The parameter is VarChar(150), so a longer reference is cut to fit by the
            ' parameter's size.
            Adpt.SelectCommand.Parameters.Add("@refno", SqlDbType.VarChar, 150).Value = ihno
            ' Allows up to 1000 seconds for the procedure before a timeout exception reaches the
            ' Catch.
            Adpt.SelectCommand.CommandTimeout = 1000
            Adpt.Fill(ds)

            ' A result with no tables makes Tables(0) throw here. The Catch then returns the error
            ' DataSet instead.
            If (ds.Tables.Count > 1) Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds

        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_get_enachbilldeskvalues_response", ihno)
            ' Returns the DataSet from obj1.GetErrorcode instead of rethrowing. Page_Load reads
            ' this result only behind its table-count and row-count checks.
            Return obj1.GetErrorcode(100, ihno & " Error occured while processing the Request")

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Calling Redirect with endResponse False, followed by CompleteRequest, ends the request
    ''' without the thread abort that Response.Redirect(url) alone would raise. The button is shown
    ''' only on the success path for branch "KW99".
    ''' </summary>
    Protected Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Try
            ' The configured value is used directly as the redirect target. A missing key throws
            ' on ToString and is logged as "Back button".
            Dim strEncrptConn As String = ConfigurationManager.AppSettings("enachbackbtnKW99URL").ToString()
            Response.Redirect(strEncrptConn, False)
            Context.ApplicationInstance.CompleteRequest()
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Back button", "Back button")
        End Try
    End Sub
End Class
