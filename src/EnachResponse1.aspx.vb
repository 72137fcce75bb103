Imports System.IO
Imports System.Text
Imports System.Web.UI

''' <summary>
''' Code-behind for the page that receives the pipe-delimited eNACH registration response in the
''' "msg" request value. It shows exactly one of three panels (success, failure, details). On
''' success it records the UMRN, looks up the mandate data and the investor/distributor flag, and
''' sends two confirmation mails.
''' </summary>
Public Class EnachResponse1
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Data-layer helper shared by every method here. It is used for the UMRN update, the mandate
    ''' lookup, the response log, error logging, decoding the connection string and building the
    ''' error result in getInvdistflagDetails.
    ''' </summary>
    Dim obj1 As New GetData
    Dim objDecode As New EncodingDecoding
    ''' <summary>
    ''' Fields are read by position after splitting on "|": index 1 is the reference number, 14 the
    ''' status code, 15 the UMRN and 24 the error text. Only status "0300" takes the success path.
    ''' If field 14 is "0300" but IsGenuineEnachResponse returns False, strMsg stays "" and the page
    ''' shows the failure panel.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strMsg As String = ""
        Dim trnno As String = ""
        Dim Trnmsg As String = ""
        Dim umrnno As String = ""
        Dim strInvstrDistflg As String = ""
        ' Set only after Emandate_BilldeskLog returns on the main path, so the Catch block logs
        ' the response only when that call has not already run.
        Dim logged As Boolean = False

        Try
            ' All three panels are hidden before anything else. Whichever branch runs below then
            ' reveals just one, and an early exception leaves none of the panels visible except
            ' what the Catch block turns on.
            divSucess.Style.Add("display", "none")
            divDetails.Style.Add("display", "none")
            divFailure.Style.Add("display", "none")
            ' Request("msg") searches the query string, form, cookies and server variables in
            ' turn. If the value is absent, ToString on Nothing throws, and the Catch block runs
            ' with Trnmsg still "".
            Trnmsg = Request("msg").ToString
            ' The raw message is written to its own log file before any parsing, so it is kept
            ' even when splitting or the signature check fails. The date goes in as a string and
            ' is converted back to Date by the parameter.
            WriteLog_WithRef_webhook("11", Trnmsg, Trnmsg, Now.Date.ToString, "", "")
            ' The response must have at least 15 fields, or indexing (14) throws
            ' IndexOutOfRangeException. AndAlso skips the signature check when the status field is
            ' empty. Each Split call re-splits the whole string.
            If Trnmsg.Split("|")(14) <> "" AndAlso New SHASample().IsGenuineEnachResponse(Trnmsg) Then
                strMsg = Trnmsg.Split("|")(14)
            End If
            If Trnmsg.Split("|")(1) <> "" Then
                trnno = Trnmsg.Split("|")(1)
            End If
            ' Reading index 15 needs at least 16 fields. The UMRN is taken only when the reference
            ' number in field 1 is present.
            If Trnmsg.Split("|")(1) <> "" Then
                umrnno = Trnmsg.Split("|")(15)
            End If

            Dim ds As New DataSet
            If strMsg = "0300" Then
                divSucess.Style.Add("display", "true")
                divFailure.Style.Add("display", "none")
                divDetails.Style.Add("display", "none")
                ' The success label joins both values. For example, trnno "TX1" and UMRN "U9"
                ' render as "TX1(UMRN NO : U9)".
                lblReferNo.InnerText = trnno & "(UMRN NO : " & umrnno & ")"
                ' The UMRN is written before fun_getEmandatedata is called. The mails build their
                ' content from the dataset returned by fun_getEmandatedata, including its en_umrn
                ' column.
                obj1.fun_UpdateuEnachUMRNno(trnno, umrnno, "")
                ds = obj1.fun_getEmandatedata("", trnno)
                Dim dtInfo As New DataSet
                ' The lookup is keyed by the transaction number. The flag is taken from the first
                ' row of the second table, and only when that table has an Invdistflag column.
                ' Otherwise it stays "", which both mail methods treat like "A" or "W" when
                ' choosing the sender and signature.
                dtInfo = getInvdistflagDetails(trnno)
                If dtInfo.Tables.Count > 1 AndAlso dtInfo.Tables(1).Rows.Count > 0 Then
                    If dtInfo.Tables(1).Columns.Contains("Invdistflag") Then
                        strInvstrDistflg = dtInfo.Tables(1).Rows(0).Item("Invdistflag").ToString
                    End If
                End If
                ' Both mails get the same dataset and flag. Each mail method catches and logs its
                ' own exceptions, so a failed investor mail does not stop the distributor mail or
                ' the logging after it.
                eNachRegistrationConfirmationMailToInvestor(ds, "", strInvstrDistflg)
                eNachRegistrationConfirmationMailToDistributor(ds, "", strInvstrDistflg)
            Else
                divSucess.Style.Add("display", "none")
                divFailure.Style.Add("display", "true")
                divDetails.Style.Add("display", "none")
                ' The failure text needs at least 25 fields. With fewer, this line throws, and the
                ' Catch block still shows the failure panel with the reference number but leaves
                ' lblError unchanged.
                lblError.InnerText = Trnmsg.Split("|")(24)
                lblRefNo.InnerText = trnno
            End If
            ' The response and the chosen status are logged after either branch. strMsg is ""
            ' whenever the status field was empty or failed the signature check.
            obj1.Emandate_BilldeskLog("", "", Trnmsg, "", "", trnno, strMsg)
            logged = True
            ' A second, identical file entry marks that the main path finished. Each call writes a
            ' separate file, so the two entries never overwrite each other.
            WriteLog_WithRef_webhook("11", Trnmsg, Trnmsg, Now.Date.ToString, "", "")
        Catch ex As Exception
            ' The full response is passed as the last argument, so the error entry can be matched
            ' to the message that caused it.
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString(), "Pageload EnachResponse", Trnmsg)
            ' When the status was 0300, the panels are left as they are. An error raised during
            ' the UMRN update, the lookups or the mails therefore does not turn a confirmed
            ' registration into a failure page.
            If strMsg <> "0300" Then
                divSucess.Style.Add("display", "none")
                divDetails.Style.Add("display", "none")
                divFailure.Style.Add("display", "true")
                lblRefNo.InnerText = trnno
            End If
            ' Logs the response only if it was actually read and the main path did not already log
            ' it.
            If Trnmsg <> "" AndAlso Not logged Then obj1.Emandate_BilldeskLog("", "", Trnmsg, "", "", trnno, strMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the LogFileBilldesk folder under the application base directory if needed, then
    ''' writes one entry per call to a new file. The file name joins the time in ddMMMyyyyhhmmss
    ''' format (12-hour clock, no AM/PM) with a 32-character GUID, so calls in the same second get
    ''' distinct files.
    ''' </summary>
    Public Sub WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As Date, ByVal ErrIn As String, ByVal callid As String)
        If Not System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk") Then System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")
        ' File.AppendText creates the file when it does not exist, and with a fresh GUID in every
        ' name it always does here.
        Dim fs As StreamWriter = File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\ErrorFile" & System.DateTime.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")
        'Write to the file:
        Dim str As New StringBuilder("")
        str.Append("Error Date      :" & vbTab & Now & vbCrLf)
        str.Append("Module          :DATALAYER" & vbCrLf)
        str.Append("User Reqrefno   :" & Reqrefno & vbCrLf)
        ' The labels do not follow the parameter names. ErrDesc is printed as "User Info", ErrSrc
        ' as "Error Desc" and the DateTime argument as "Other Info".
        str.Append("User Info       :" & ErrDesc & vbCrLf)
        str.Append("Error Desc      :" & ErrSrc & vbCrLf)
        str.Append("Other Info      :" & DateTime & vbCrLf)
        str.Append("Error In        :" & ErrIn & vbCrLf)
        str.Append("Parameter Info  :" & callid & vbCrLf)
        str.Append("*********************************************************************")
        fs.WriteLine(str.ToString)
        'Close the file:
        fs.Close()
        If fs Is Nothing = True Then
            fs.Close()
            fs = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the investor's HTML confirmation from the first row of table 1 and every row of table
    ''' 2 of the mandate dataset, then sends it through a late-bound CDO.Message configured from
    ''' AppSettings. The dataset needs at least three tables and a row in table 1; otherwise
    ''' indexing throws. Every exception is logged and swallowed, so the caller gets no error.
    ''' </summary>
    Public Function eNachRegistrationConfirmationMailToInvestor(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal invdistflag As String) As String
        Dim client1 As New Net.Mail.SmtpClient
        Dim messg As Net.Mail.MailMessage
        messg = New Net.Mail.MailMessage()
        Dim sflag, InvKId, email, mob, dob, trnxid, penum, scMem, pcode, trnNo, addr1, addr2, addr3, addr4, addr5, fund, sch, euin, refno, strBody, appno, invno, bankid As String
        Dim objectBody As Object
        Dim Invflag, sfno, ftype, ihno, Kusername, Kpwd, Pghoflg, attach, invrefno, pghodeatiled, ccaddress, bccaddress As String
        Dim BDpopup As String
        Dim sb As New System.Text.StringBuilder
        Dim smtpserver As String
        Dim url As String
        Dim ds As DataSet
        Dim custname As String
        Dim accno As String
        Dim startdt As String
        Dim enddate As String
        Dim tranamt As String
        Dim strcontact As String
        Dim trnxdate As String
        Dim swbdyValue As String
        Dim umrnno As String
        Dim strinvmail As String
        Dim clienttxn, clientref, clientfail_msg, StrInvAMCCode, Strpan, StrFrmAMC As String
        Dim strBcc As String
        Dim SendMailUsername, SendMailPassword, MailServer, MailServerPort, SendUsing, SendMailAuth, envpath, Mailsentstatus As String
        email = System.Web.HttpUtility.UrlDecode(email)
        Dim ih As String = ""
        Dim acc As String = ""
        Dim Strpan_Inv, StrFrmAMC_inv As String
        Strpan = ""
        Try
            Dim stremailFrm As String = "mfspins@mailer.example"
            ' Each AppSettings value is read with ToString, so a missing key throws here and no
            ' mail is sent.
            smtpserver = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            SendMailUsername = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString
            SendMailPassword = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString
            MailServerPort = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString
            SendUsing = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString
            SendMailAuth = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Dim stremailFrmdistributor As String = ""
            If invdistflag.ToUpper() = "I" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            ElseIf invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            ElseIf invdistflag.ToUpper() = "K" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString()
            ElseIf invdistflag.ToUpper() = "G" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            ElseIf invdistflag.ToUpper() = "" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            End If
            strBcc = System.Configuration.ConfigurationManager.AppSettings("LinkMailBCC").ToString()
            custname = If(dsgetdata.Tables(1).Rows(0).Item("en_customername").ToString() <> "", dsgetdata.Tables(1).Rows(0).Item("en_customername").ToString(), "")
            Strpan = dsgetdata.Tables(1).Rows(0).Item("en_pan").ToString()
            Dim bank_id As String = dsgetdata.Tables(1).Rows(0).Item("en_BankId").ToString
            accno = dsgetdata.Tables(1).Rows(0).Item("en_Accountnumber").ToString
            startdt = dsgetdata.Tables(1).Rows(0).Item("en_StartDate").ToString
            enddate = dsgetdata.Tables(1).Rows(0).Item("en_EndDate").ToString
            tranamt = dsgetdata.Tables(1).Rows(0).Item("en_SIAmount").ToString
            umrnno = dsgetdata.Tables(1).Rows(0).Item("en_umrn").ToString
            ihno = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
            ' DateTime.Parse uses the server's current culture, so an entry date that culture
            ' cannot read throws, and no mail is sent.
            Dim dt As DateTime = DateTime.Parse(dsgetdata.Tables(1).Rows(0).Item("en_entdt").ToString().Trim)
            trnxdate = dt.ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            email = dsgetdata.Tables(1).Rows(0).Item("en_email").ToString
            strcontact = dsgetdata.Tables(1).Rows(0).Item("en_contact").ToString
            If custname <> "" Then
                sb.Append("<html><br>Dear <b>" & custname & " ,</b>")
            Else
                sb.Append("<html><br>Dear <b>Investor</b>")
            End If
            sb.Append("<tr>" + "<td><br></td>" + "<td>&nbsp;</td></tr>")
            sb.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>We would like to inform you that your eNACH registration done successfully at your bank. You can now start investing using eNACH.</style></span></b>")
            sb.Append("<br/>")
            sb.Append("<br/>")
            sb.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Please quote the below Paymode Type for all future transactions in below List of fund houses using eNACH.</style></span></b>")


            sb.Append("<tr>" + "<td><br></td>" + "<td>&nbsp;</td></tr>")
            sb.Append("<table width='65%' border='1'>")
            sb.Append("<tr><td>Investor Name</td><td>" & custname & "</td></tr>")
            sb.Append("<tr><td>PAN Number</td><td>" & Strpan & "</td></tr>")
            sb.Append("<tr><td>Bank Name</td><td>" & bank_id & "</td></tr>")
            ' Masks the account number down to its last four characters behind eight fixed x's.
            ' For example, "123456789012" becomes "xxxxxxxx9012". An account number shorter than
            ' four characters makes Substring throw, and no mail is sent.
            acc = "xxxxxxxx" & accno.Substring(accno.Length - 4, 4)
            sb.Append("<tr><td>Bank A.C No</td><td>" & acc & "</td></tr>")
            sb.Append("<tr><td>eNACH Start Date</td><td>" & startdt & "</td></tr>")
            sb.Append("<tr><td>eNACH End Date</td><td>" & enddate & "</td></tr>")
            sb.Append("<tr><td>Mobile Number</td><td>" & strcontact & "</td></tr>")
            sb.Append("<tr><td>Transaction Limit Amount</td><td>" & tranamt & "</td></tr>")
            sb.Append("<tr><td>UMRN No</td><td>" & umrnno & "</td></tr>")
            sb.Append("<tr><td>Pay Mode Type</td><td>eNACH</td></tr>")

            sb.Append("<tr><td>eNACH Participating AMCs</td><td><ul>")

            ' One list item per participating fund row. A DBNull in fund_desc cannot be converted
            ' to String, which throws and stops the mail.
            For Each rw As DataRow In dsgetdata.Tables(2).Rows
                Dim amcname As String = rw("fund_desc")
                sb.Append("<li>" & amcname & "</li>")
            Next

            sb.Append("</ul></td></tr></table>")
            sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>For any further assistance please get in touch with your Distributor" & euin & ".</span> ")

            sb.Append("<br>&nbsp;")
            sb.Append("<br>Regards,")
            If invdistflag.ToUpper() = "I" Or invdistflag.ToUpper() = "K" Then
                sb.Append("<br> NorvaNix Team")
            ElseIf invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then
                sb.Append("<br> NorvaNix Distributor Services")
            ElseIf invdistflag.ToUpper() = "G" Then
                sb.Append("<br> KBOLT GO Team")
            ElseIf invdistflag.ToUpper() = "" Then
                sb.Append("<br> NorvaNix Distributor Services")
            End If

            sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & stremailFrmdistributor & " for further assistance.</span> ")
            sb.Append("</body></html>")
            ' CDO.Message is created by late binding, so the COM component must be registered on
            ' the server, and the members used below are resolved only at run time.
            objectBody = CreateObject("CDO.Message")
            ' Server, port, send method, authentication mode and credentials all come from
            ' AppSettings. Update commits these fields before Send uses them.
            With objectBody.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = MailServerPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = SendUsing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = SendMailAuth
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = SendMailUsername
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = SendMailPassword
                .Update()
            End With
            With objectBody.Fields
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" & sfno & "_" & accno & "_" & ihno & ""
                .Update()
            End With

            With objectBody
                .From = stremailFrmdistributor
                ' The investor's address is the en_email column, and the LinkMailBCC address is
                ' blind-copied on every mail.
                .To = email
                .bcc = strBcc
                If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                    ih = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                    bank_id = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
                End If
                ' The PAN read from the dataset is placed in the subject as well as in the body
                ' table.
                .subject = "Your eNACH Registration Confirmation under PAN : " & Strpan
                .htmlBody = sb.ToString()
                .Send()
            End With
            strinvmail = CStr(messg.DeliveryNotificationOptions)
            If strinvmail = "0" Then
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            Else
            End If
            objectBody = Nothing
        Catch ex As Exception
            ' Failures are logged under the tag "send_InvMail_enach" with no parameter text, so
            ' this entry does not record which transaction failed.
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString(), "send_InvMail_enach", "")
        End Try
        Return Mailsentstatus
    End Function
    ''' <summary>
    ''' Sends the same registration summary to the distributor. Compared with the investor mail, it
    ''' is addressed to the agentemail column, greets by agentname and omits the masked account row
    ''' and the distributor-assistance line. The sender is chosen by the same flag mapping, and
    ''' exceptions are likewise logged and swallowed.
    ''' </summary>
    Public Function eNachRegistrationConfirmationMailToDistributor(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal invdistflag As String) As String
        Dim client1 As New Net.Mail.SmtpClient
        Dim messg As Net.Mail.MailMessage
        messg = New Net.Mail.MailMessage()
        Dim sflag, InvKId, email, mob, dob, trnxid, penum, scMem, pcode, trnNo, addr1, addr2, addr3, addr4, addr5, fund, sch, euin, refno, strBody, appno, invno, bankid As String
        Dim objectBody As Object
        Dim Invflag, sfno, ftype, ihno, Kusername, Kpwd, Pghoflg, attach, invrefno, pghodeatiled, ccaddress, bccaddress As String
        Dim BDpopup As String
        Dim sb As New System.Text.StringBuilder
        Dim smtpserver As String
        Dim url As String
        Dim ds As DataSet
        Dim custname As String
        Dim accno As String
        Dim startdt As String
        Dim enddate As String
        Dim tranamt As String
        Dim strcontact As String
        Dim trnxdate As String
        Dim swbdyValue As String
        Dim umrnno As String
        Dim strinvmail As String
        Dim clienttxn, clientref, clientfail_msg, StrInvAMCCode, Strpan, StrFrmAMC As String
        Dim strBcc As String
        Dim SendMailUsername, SendMailPassword, MailServer, MailServerPort, SendUsing, SendMailAuth, envpath, Mailsentstatus As String
        email = System.Web.HttpUtility.UrlDecode(email)
        Dim ih As String = ""
        Dim acc As String = ""
        Dim Strpan_Inv, StrFrmAMC_inv As String
        Strpan = ""
        Dim ARN_Code As String
        Dim distributor_email As String
        Try
            Dim stremailFrm As String = "mfspins@mailer.example"
            smtpserver = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            SendMailUsername = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString
            SendMailPassword = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString
            MailServerPort = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString
            SendUsing = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString
            SendMailAuth = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Dim stremailFrmdistributor As String = ""
            If invdistflag.ToUpper() = "I" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            ElseIf invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            ElseIf invdistflag.ToUpper() = "K" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmPrisavoMFSEmailid").ToString()
            ElseIf invdistflag.ToUpper() = "G" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            ElseIf invdistflag.ToUpper() = "" Then
                stremailFrmdistributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_distributor").ToString()
            End If
            strBcc = System.Configuration.ConfigurationManager.AppSettings("LinkMailBCC").ToString()
            custname = If(dsgetdata.Tables(1).Rows(0).Item("en_customername").ToString() <> "", dsgetdata.Tables(1).Rows(0).Item("en_customername").ToString(), "")
            Strpan = dsgetdata.Tables(1).Rows(0).Item("en_pan").ToString()
            Dim bank_id As String = dsgetdata.Tables(1).Rows(0).Item("en_BankId").ToString
            accno = dsgetdata.Tables(1).Rows(0).Item("en_Accountnumber").ToString
            startdt = dsgetdata.Tables(1).Rows(0).Item("en_StartDate").ToString
            enddate = dsgetdata.Tables(1).Rows(0).Item("en_EndDate").ToString
            tranamt = dsgetdata.Tables(1).Rows(0).Item("en_SIAmount").ToString
            umrnno = dsgetdata.Tables(1).Rows(0).Item("en_umrn").ToString
            ' The agentname column is used as the greeting name; when it is empty, the greeting
            ' falls back to "Distributor".
            ARN_Code = dsgetdata.Tables(1).Rows(0).Item("agentname").ToString
            distributor_email = dsgetdata.Tables(1).Rows(0).Item("agentemail").ToString
            ihno = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
            Dim dt As DateTime = DateTime.Parse(dsgetdata.Tables(1).Rows(0).Item("en_entdt").ToString().Trim)
            trnxdate = dt.ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            email = dsgetdata.Tables(1).Rows(0).Item("en_email").ToString
            strcontact = dsgetdata.Tables(1).Rows(0).Item("en_contact").ToString
            If ARN_Code <> "" Then
                sb.Append("<html><br>Dear <b>" & ARN_Code & " ,</b>")
            Else
                sb.Append("<html><br>Dear <b>Distributor</b>")
            End If
            sb.Append("<tr>" + "<td><br></td>" + "<td>&nbsp;</td></tr>")
            sb.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Thank you for Initiating eNACH Registration, Investor approved the eNACH Registration initiated by you.</style></span></b>")
            sb.Append("<br/>")
            sb.Append("<br/>")
            sb.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>Please find the transaction summary below.</style></span></b>")
            sb.Append("<tr>" + "<td><br></td>" + "<td>&nbsp;</td></tr>")
            sb.Append("<table width='65%' border='1'>")
            sb.Append("<tr><td>Investor Name</td><td>" & custname & "</td></tr>")
            sb.Append("<tr><td>PAN Number</td><td>" & Strpan & "</td></tr>")
            ' Unlike the investor mail, this table has no bank account row.
            sb.Append("<tr><td>Bank Name</td><td>" & bank_id & "</td></tr>")
            sb.Append("<tr><td>eNACH Start Date</td><td>" & startdt & "</td></tr>")
            sb.Append("<tr><td>eNACH End Date</td><td>" & enddate & "</td></tr>")
            sb.Append("<tr><td>Mobile Number</td><td>" & strcontact & "</td></tr>")
            sb.Append("<tr><td>Transaction Limit Amount</td><td>" & tranamt & "</td></tr>")
            sb.Append("<tr><td>UMRN No</td><td>" & umrnno & "</td></tr>")
            sb.Append("<tr><td>Pay Mode Type</td><td>eNACH</td></tr>")

            sb.Append("<tr><td>eNACH Participating AMCs</td><td><ul>")

            ' As in the investor mail, a DBNull in fund_desc throws and stops this mail.
            For Each rw As DataRow In dsgetdata.Tables(2).Rows
                Dim amcname As String = rw("fund_desc")
                sb.Append("<li>" & amcname & "</li>")

            Next

            sb.Append("</ul></td></tr></table>")

            sb.Append("<br>&nbsp;")
            sb.Append("<br>Regards,")
            If invdistflag.ToUpper() = "A" Or invdistflag.ToUpper() = "W" Or invdistflag.ToUpper() = "" Then
                sb.Append("<br> NorvaNix Distributor Services")
            ElseIf invdistflag.ToUpper() = "G" Then
                sb.Append("<br> KBOLT GO Team")
            End If
            sb.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & stremailFrmdistributor & " for further assistance.</span> ")
            sb.Append("</body></html>")
            objectBody = CreateObject("CDO.Message")
            With objectBody.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = MailServerPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = SendUsing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = SendMailAuth
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = SendMailUsername
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = SendMailPassword
                .Update()
            End With
            With objectBody.Fields
                ' The header prefix is the same as in the investor mail, so both mails for a
                ' registration carry the same X-APIHEADER value.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" & sfno & "_" & accno & "_" & ihno & ""
                .Update()
            End With

            With objectBody
                .From = stremailFrmdistributor
                ' The recipient is taken from the dataset's agentemail column rather than the
                ' investor's address.
                .To = distributor_email
                .bcc = strBcc
                If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                    ih = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                    bank_id = dsgetdata.Tables(1).Rows(0).Item("en_ihno").ToString
                End If
                .subject = "Your eNACH Registration Confirmation under PAN : " & Strpan
                .htmlBody = sb.ToString()
                .Send()
            End With
            strinvmail = CStr(messg.DeliveryNotificationOptions)
            If strinvmail = "0" Then
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            Else
            End If
            objectBody = Nothing
        Catch ex As Exception
            ' Logged under the same tag as the investor mail, so the log alone does not show which
            ' of the two mails failed.
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString(), "send_InvMail_enach", "")
        End Try
        Return Mailsentstatus
    End Function

    ''' <summary>
    ''' Runs the stored procedure ktrack_get_enachbilldeskvalues_response for the given reference
    ''' and returns its result sets, renamed Dtinformation and DtData. Page_Load passes the
    ''' transaction number here and reads the flag from the second table by index.
    ''' </summary>
    Public Function getInvdistflagDetails(ByVal ihno As String) As DataSet
        Try

            Dim dataSetrefno As New DataSet()
            Dim cmd As New SqlClient.SqlCommand
            Dim constr As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            ' The connection string comes from the KBOLT app setting and is passed through
            ' TamperProofStringDecode with the key "KBCONSTR" before use.
            Dim Sqlconn As New SqlClient.SqlConnection(obj1.TamperProofStringDecode(constr, "KBCONSTR")) 'sql connection
            Dim Sqlad As New SqlClient.SqlDataAdapter("ktrack_get_enachbilldeskvalues_response", Sqlconn) ' Sql dataadapter
            Sqlad.SelectCommand.CommandType = CommandType.StoredProcedure
            ' A VarChar parameter with size 150 sends at most 150 characters, so a longer
            ' reference would be truncated.
            Sqlad.SelectCommand.Parameters.Add("@refno", SqlDbType.VarChar, 150).Value = ihno
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds while
            ' the page request waits.
            Sqlad.SelectCommand.CommandTimeout = 1000
            ' Fill opens and closes the connection itself when it starts closed, so no explicit
            ' Open or Close is needed.
            Sqlad.Fill(dataSetrefno)
            ' Renaming does not change table order, and Page_Load still reads Tables(1) by index.
            ' When the procedure returns no tables, Tables(0) throws and the Catch block below
            ' runs.
            If dataSetrefno.Tables.Count > 1 Then
                dataSetrefno.Tables(0).TableName = "Dtinformation"
                dataSetrefno.Tables(1).TableName = "DtData"
            Else
                dataSetrefno.Tables(0).TableName = "Dtinformation"
            End If
            Return dataSetrefno
        Catch ex As Exception
            Dim str As String = ihno
            obj1.WriteLog(ex.Message, ex.Source, System.DateTime.Now.ToString(), "ktrack_get_enachbilldeskvalues_response", str)
            ' An error result from GetErrorcode is returned instead of throwing. Page_Load takes a
            ' flag only when the returned set has a second table with an Invdistflag column.
            Return obj1.GetErrorcode(100, ihno & " Error occured while processing the Request")
        Finally
        End Try
    End Function
End Class
