#Region "References"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports System.Web
#End Region


''' <summary>
''' Code-behind page that receives the pipe-delimited registration response in the msg request
''' value, shows either the success or the failure block, stores the UMRN on success, logs the raw
''' response and mails the investor a confirmation.
''' </summary>
Public Class EnachResponse_Customfund
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper used for the database update, the record fetch, the response log and exception
    ''' logging; every catch block in the page reports through its WriteLog.
    ''' </summary>
    Dim obj1 As New GetData
    Dim objDecode As New EncodingDecoding

    ''' <summary>
    ''' All three result blocks start hidden, and only the branch taken re-shows one, so exactly one
    ''' block becomes visible when no exception occurs. Fields are read by position after splitting
    ''' on the pipe, so a message with fewer than 25 fields throws and lands in the catch.
    ''' </summary>
    Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim TrProceCode As String = ""
        Dim TrnxRefno As String = ""
        Dim ResponceComonBit As String = ""
        Dim TrCode As String = ""
        Dim Umrnno As String = ""
        Try
            divSucess.Style.Add("display", "none")
            divDetails.Style.Add("display", "none")
            divFailure.Style.Add("display", "none")
            ' If the request has no msg value, ToString on Nothing throws and the catch shows the
            ' failure block with an empty reference number.
            ResponceComonBit = Request("msg").ToString()
            ' The raw response goes to its own log file before any parsing, so even a message that
            ' later fails to split is still recorded.
            WriteLog_WithRef_webhook("11", ResponceComonBit, ResponceComonBit, Now.Date.ToString(), "", "")

            ' TrCode stays empty unless field 0 matches this value, and the empty string is what
            ' reaches the UMRN update otherwise.
            If ResponceComonBit.Split("|")(0) = "ELVONEXB" Then
                TrCode = "176"
            End If
            ' The code is taken only when field 14 is non-empty and the response check returns
            ' True; if the check fails TrProceCode stays empty, so even a response carrying 0300
            ' falls into the failure branch.
            If ResponceComonBit.Split("|")(14) <> "" AndAlso New SHASample().IsGenuineEnachResponse(ResponceComonBit) Then
                TrProceCode = ResponceComonBit.Split("|")(14) 'Response Message Code
            End If
            '------------Success/Failure valu get start-----------
            If ResponceComonBit.Split("|")(1) <> "" Then
                TrnxRefno = ResponceComonBit.Split("|")(1) 'Transactionrefno
            End If
            ' The UMRN is read from field 15 whenever field 1 has a reference, even on failure,
            ' though only the success branch uses it.
            If ResponceComonBit.Split("|")(1) <> "" Then
                Umrnno = ResponceComonBit.Split("|")(15)
            End If
            Dim ds As New DataSet()
            ' Only the exact code 0300 takes the success path; any other value, including an empty
            ' code, shows the failure block.
            If TrProceCode = "0300" Then


                ' Adding the display key again replaces the none set at the top, so this block is
                ' no longer hidden.
                divSucess.Style.Add("display", "true")
                divFailure.Style.Add("display", "none")
                divDetails.Style.Add("display", "none")
                lblReferNo.InnerText = TrnxRefno & "(UMRN NO : " & Umrnno & ")"
                ' The UMRN update runs before the fetch, and the data set fetched next is what the
                ' confirmation mail reads, from its second table, first row.
                obj1.fun_UpdateuEnachUMRNno(TrnxRefno, Umrnno, TrCode)
                ds = obj1.fun_getEmandatedata("", TrnxRefno)
                ' The mail function catches and logs its own errors, so a mail failure does not
                ' switch the page to the failure block.
                eNachRegistrationConfirmationMailToInvestor(ds, "")


            Else

                divSucess.Style.Add("display", "none")
                divFailure.Style.Add("display", "true")
                divDetails.Style.Add("display", "none")
                ' Field 24 holds the text shown to the user as the failure reason.
                lblError.InnerText = ResponceComonBit.Split("|")(24)
                lblRefNo.InnerText = TrnxRefno
            End If
            ' Logged for both outcomes; on a failed check the stored code is the empty string.
            obj1.Emandate_BilldeskLog("", "", ResponceComonBit, "", "", TrnxRefno, TrProceCode)

            ' Repeats the first log call, so a request that reaches this point leaves two files
            ' with identical text.
            WriteLog_WithRef_webhook("11", ResponceComonBit, ResponceComonBit, Now.Date.ToString(), "", "")
        Catch ex As Exception
            ' An exception after the success code was set leaves the success block as it was;
            ' otherwise the failure block is shown with whatever reference number was parsed
            ' before the error.
            If TrProceCode <> "0300" Then
                divFailure.Style.Add("display", "true")
                lblRefNo.InnerText = TrnxRefno
            End If
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString(), "Pageload EnachResponse", ResponceComonBit)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one formatted block to a new file per call, under a folder beside the application
    ''' base directory; Page_Load passes the raw message as both ErrDesc and ErrSrc, so it appears
    ''' under two labels.
    ''' </summary>
    Public Sub WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ErrIn As String, ByVal callid As String)
        ' The folder is created on first use so AppendText below does not fail on a missing
        ' directory.
        If Not System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk") Then
            System.IO.Directory.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")
        End If
        Dim MyLogText As System.IO.StreamWriter
        ' The timestamp plus a fresh GUID makes every call produce a separate file, so concurrent
        ' requests never append to the same one.
        MyLogText = IO.File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\ErrorFile" & System.DateTime.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")

        Dim ErrorBuilder As New StringBuilder("")
        ErrorBuilder.Append("Error Date      :" & vbTab & Now & vbCrLf)
        ErrorBuilder.Append("Module          :" & "DATALAYER" & vbCrLf)
        ErrorBuilder.Append("User Reqrefno   :" & Reqrefno & vbCrLf)
        ErrorBuilder.Append("User Info       :" & ErrDesc & vbCrLf)
        ErrorBuilder.Append("Error Desc      :" & ErrSrc & vbCrLf)
        ErrorBuilder.Append("Other Info      :" & DateTime & vbCrLf)
        ErrorBuilder.Append("Error In        :" & ErrIn & vbCrLf)
        ErrorBuilder.Append("Parameter Info  :" & callid & vbCrLf)
        ErrorBuilder.Append("*********************************************************************")
        MyLogText.WriteLine(ErrorBuilder.ToString())

        MyLogText.Close()
        If MyLogText Is Nothing Then

            MyLogText.Close()
            MyLogText = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Builds an HTML confirmation from row 0 of the second table and sends it through CDO. The
    ''' data set must have at least two tables and that row must exist, or the exception is caught,
    ''' logged and no mail goes out.
    ''' </summary>
    Function eNachRegistrationConfirmationMailToInvestor(ByVal dsgetdata As DataSet, ByVal attachment As String) As String
        Dim sendbccmail As String
        Dim sendbccinternaluser As String
        Dim responsedecodedstr As String
        Dim trxcode As String
        Dim currentdate As String
        Dim bankname As String
        Dim fname As String
        Dim bankaccount As String
        Dim StartDate As String
        Dim EndDate As String
        Dim RecurAmount As String
        Dim PMSAmount As String
        Dim PMSrefno As String
        Dim funddetails As String
        Dim sign As String
        Dim bankid As String
        Dim assetData As String
        Dim pinstitution As String
        Dim pvendor As String
        Dim transactiondate As String
        Dim TrLimitAmt As String
        Dim sbuilder As New System.Text.StringBuilder
        Dim bodymsg As String
        Dim sttype As String
        Dim mailcontent As String

        Dim smtpClient As New SmtpClient
        Dim msg As New MailMessage

        Dim MailDeliveryNotificationOption As String
        responsedecodedstr = HttpUtility.UrlDecode(responsedecodedstr)
        Dim tranrefno As String = ""
        Dim InvRefNo As String = ""
        Dim umrnnno As String = ""
        Try
            Dim username As String
            Dim password As String
            Dim server As String
            Dim port As String
            Dim sendusing As String
            Dim smtpauth As String
            Dim strfrommail As String
            Dim LinkMailBCC As String
            Dim FromSendermailid As String
            FromSendermailid = "noreply@sender.example"
            ' Any missing appSettings key makes ToString throw on Nothing, which also stops the
            ' mail before it is built.
            server = ConfigurationManager.AppSettings("Server").ToString()

            username = ConfigurationManager.AppSettings("smtpUserName").ToString()
            password = ConfigurationManager.AppSettings("smtpPassword").ToString()
            port = ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauth = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            strfrommail = ConfigurationManager.AppSettings("ElvonexEmailId").ToString()
            LinkMailBCC = ConfigurationManager.AppSettings("LinkMailBCC").ToString()

            If dsgetdata.Tables(1).Rows(0)("en_customername").ToString() <> "" Then
                fname = dsgetdata.Tables(1).Rows(0)("en_customername").ToString()
            Else
                fname = ""
            End If

            ' The en_pan value is kept in bankname; it fills the PAN row and the subject line.
            bankname = dsgetdata.Tables(1).Rows(0)("en_pan").ToString()
            bankid = dsgetdata.Tables(1).Rows(0)("en_BankId").ToString()
            bankaccount = dsgetdata.Tables(1).Rows(0)("en_Accountnumber").ToString()
            StartDate = dsgetdata.Tables(1).Rows(0)("en_StartDate").ToString()
            EndDate = dsgetdata.Tables(1).Rows(0)("en_EndDate").ToString()
            PMSrefno = dsgetdata.Tables(1).Rows(0)("en_TxnAmount").ToString()
            umrnnno = dsgetdata.Tables(1).Rows(0)("en_umrn").ToString()
            InvRefNo = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            ' An empty or unparseable en_entdt makes Date.Parse throw, which aborts the whole mail
            ' through the catch.
            TrLimitAmt = Date.Parse(dsgetdata.Tables(1).Rows(0)("en_entdt").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            ' The recipient address is kept in responsedecodedstr, overwriting the earlier decoded
            ' value.
            responsedecodedstr = dsgetdata.Tables(1).Rows(0)("en_email").ToString()
            trxcode = dsgetdata.Tables(1).Rows(0)("en_contact").ToString()
            RecurAmount = dsgetdata.Tables(1).Rows(0)("en_SIAmount").ToString()

            ' Without a customer name the greeting falls back to a generic salutation, and the
            ' name row in the table is left blank.
            If Not fname = "" Then
                sbuilder.Append("<html><br>" & "Dear <b>" & fname & " ,</b>")
            Else
                sbuilder.Append("<html><br>" & "Dear <b>Investor</b>")
            End If
            sbuilder.Append("<br/>")
            sbuilder.Append("<br/>")
            sbuilder.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>" & "We would like to inform you that your request for e-NACH registration has been successfully completed with the bank with following details: " & "</style></span></b>")
            sbuilder.Append("<br/>")
            sbuilder.Append("<br/>")
            ' Row values are concatenated into the HTML without encoding, so they appear exactly
            ' as stored.
            sbuilder.Append("<table width='65%' border='1'>")
            sbuilder.Append("<tr><td>Investor Name</td><td>" & fname & "</td></tr>")
            sbuilder.Append("<tr><td>PAN No</td><td>" & bankname & "</td></tr>")
            sbuilder.Append("<tr><td>Bank Name</td><td>" & bankid & "</td></tr>")
            sbuilder.Append("<tr><td>Bank A.C No</td><td>" & bankaccount & "</td></tr>")
            sbuilder.Append("<tr><td>eNACH Start Date</td><td>" & StartDate & "</td></tr>")
            sbuilder.Append("<tr><td>eNACH End Date</td><td>" & EndDate & "</td></tr>")
            sbuilder.Append("<tr><td>Mobile Number</td><td>" & trxcode & "</td></tr>")
            sbuilder.Append("<tr><td>Transaction Limit Amount</td><td>" & RecurAmount & "</td></tr>")
            sbuilder.Append("<tr><td>Pay Mode Type</td><td>" & "eNACH" & "</td></tr>")
            sbuilder.Append("<tr><td>UMRN No</td><td>" & umrnnno & "</td></tr></table>")


            sbuilder.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>" & "You can now start transacting with the above mentioned e-NACH." & "</style></span> ")
            sbuilder.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>" & "You will be able to use this e-Nach mandate to make investments in all folios where the bank mandate on which this e-Nach drawn is registered. We therefore strongly recommend to register this bank mandate in all your folios." & "</style></span> ")
            sbuilder.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>" & "Happy Investing! " & "</style></span> ")
            sbuilder.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>" & "Should you have any clarifications, please call your financial advisor or please feel free to call us at 1800 555 0100 Monday to Saturday between 9.00 am and 7.00 pm or email us at " & strfrommail & "</span> ")
            sbuilder.Append("<br>&nbsp;")
            sbuilder.Append("<br>Warm Regards,")
            sbuilder.Append("<br>Customer Service")
            sbuilder.Append("<br>Elvonex Mutual")
            sbuilder.Append("<br>Registrar: NorvaNix Private Limited")

            sbuilder.Append("</body></html>")
            Dim eMail         '' define email object    
            ' The message is late-bound COM, not the SmtpClient and MailMessage created above;
            ' server, port, send method and credentials come from the appSettings values read
            ' earlier.
            eMail = CreateObject("CDO.Message") ''  Create email Object    
            With eMail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = server
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = port
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauth
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = username
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = password
                ' Update commits the configuration fields; without it the settings above are not
                ' applied to the send.
                .Update()
            End With

            With eMail.Fields
                ' The header value is built while tranrefno is still empty, so for account A and
                ' reference R it reads enach_invmail__A_R with a doubled underscore.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" & tranrefno & "_" & bankaccount & "_" & InvRefNo
                .Update()
            End With
            eMail.From = strfrommail
            eMail.To = responsedecodedstr
            eMail.bcc = LinkMailBCC

            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                InvRefNo = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                InvRefNo = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            End If
            ' The subject carries the same en_pan value shown in the table.
            eMail.subject = "Successful registration of your e-NACH request for PAN " & bankname
            eMail.htmlBody = sbuilder.ToString()
            ' Send errors land in the catch and are logged under send_InvMail_enach; the caller is
            ' not told.
            eMail.Send()


            MailDeliveryNotificationOption = msg.DeliveryNotificationOptions

            If MailDeliveryNotificationOption = "0" Then
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            End If
            eMail = Nothing
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "send_InvMail_enach", "")
        End Try
        Return pinstitution
    End Function
    ''' <summary>
    ''' Sends the user to the URL in the enachbackbtnURL setting; if the setting is missing,
    ''' ToString throws and the error is only logged.
    ''' </summary>
    Protected Sub btnback_Click(sender As Object, e As System.EventArgs) Handles btnback.Click
        Try

            Dim enachbackbtnURL As String = ConfigurationManager.AppSettings("enachbackbtnURL").ToString()
            ' Passing False keeps the current thread from being aborted, and CompleteRequest then
            ' skips the rest of the pipeline so the redirect response goes out without further
            ' page processing.
            Response.Redirect(enachbackbtnURL, False)
            Context.ApplicationInstance.CompleteRequest()

        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "Back button", "Back button")

        End Try
    End Sub

End Class
