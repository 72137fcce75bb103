Imports System.Web.UI

Imports System.IO
Imports System.Configuration
Imports System.Net.Mail
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic


''' <summary>
''' Handles the e-NACH mandate registration response for the "TRUSTMFB" flow: it reads a
''' pipe-delimited "msg" value, logs it, and decides between a success and a failure panel. The
''' status at field 14 counts only when SHASample().IsGenuineEnachResponse accepts the whole
''' message. A status of "0300" stores the UMRN from field 15 against the batch reference from field
''' 1, reloads the mandate data and emails the investor through CDO. Either outcome is written to
''' the Billdesk log through GetData, and a separate log file is written before and after
''' processing. The back button sends the user to a URL read from configuration.
''' </summary>
Public Class EnachResponse_Trust
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared data helper: Page_Load, the mail function and the back button all use it for UMRN
    ''' updates, mandate lookups and error logging.
    ''' </summary>
    Dim obj1 As New GetData
    Dim objDecode As New EncodingDecoding
    Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim str As String = ""
        Dim batchref As String = ""
        Dim trtype As String = ""
        Dim inumber As String = ""
        Dim rspval As String = ""
        Try
            ' All three panels are hidden first, so only the branch taken below shows one; a later
            ' Style.Add with the same key overwrites "none".
            divSucess.Style.Add("display", "none")
            divDetails.Style.Add("display", "none")
            divFailure.Style.Add("display", "none")
            ' Request("msg") searches the query string, form, cookies and server variables. If the
            ' value is missing, ToString throws, and the Catch shows the failure panel with an
            ' empty reference.
            rspval = Request("msg").ToString()

            ' Each call writes its own log file, so this raw-message entry and the one at the end
            ' stay separate; Now.Date carries only today's date, with no time.
            WriteLog_WithRef_webhook("11", rspval, rspval, Now.Date.ToString, "", "")

            ' trtype stays empty for any other first field and is passed that way to the UMRN
            ' update.
            If rspval.Split("|"c)(0) = "TRUSTMFB" Then
                trtype = "185"
            End If

            ' The status is taken only if field 14 is non-empty and the whole message passes the
            ' genuineness check; otherwise str stays "", which forces the failure branch. The
            ' message needs at least 15 fields, or the split index throws into the Catch.
            If rspval.Split("|"c)(14) <> "" AndAlso New SHASample().IsGenuineEnachResponse(rspval) Then
                str = rspval.Split("|"c)(14)
            End If

            If rspval.Split("|"c)(1) <> "" Then
                batchref = rspval.Split("|"c)(1)
            End If
            ' Field 15 is read whenever field 1 is non-empty. For example,
            ' "TRUSTMFB|B123|…|0300|U456|…" gives batchref "B123", inumber "U456" and the label
            ' "B123(UMRN NO : U456)".
            If rspval.Split("|"c)(1) <> "" Then
                inumber = rspval.Split("|"c)(15)
            End If
            Dim dtListbywaybill = New DataSet
            ' "0300" is the only status treated as success; an empty string, from an absent or
            ' rejected status, and every other code fall to the failure branch.
            If str = "0300" Then
                divSucess.Style.Add("display", "true")
                divFailure.Style.Add("display", "none")
                divDetails.Style.Add("display", "none")
                lblReferNo.InnerText = batchref & "(UMRN NO : " & inumber & ")"
                ' The UMRN update runs before the mandate data is fetched and mailed, so the mail
                ' is built after the database call.
                obj1.fun_UpdateuEnachUMRNno(batchref, inumber, trtype)
                ' The mail function reads row 0 of the second table in this DataSet, so the fetch
                ' must return at least two tables.
                dtListbywaybill = obj1.fun_getEmandatedata("", batchref)
                eNachRegistrationConfirmationMailToInvestor(dtListbywaybill, "")

            Else
                divSucess.Style.Add("display", "none")
                divFailure.Style.Add("display", "true")
                divDetails.Style.Add("display", "none")
                ' The failure text comes from field 24, so failure messages need at least 25
                ' fields; a shorter one throws, and the Catch still shows the failure panel.
                lblError.InnerText = rspval.Split("|"c)(24)
                lblRefNo.InnerText = batchref
            End If
            ' This log call runs for both outcomes and records the raw message, the batch
            ' reference and the status that was accepted.
            obj1.Emandate_BilldeskLog("", "", rspval, "", "", batchref, str)
            WriteLog_WithRef_webhook("11", rspval, rspval, Now.Date.ToString, "", "")
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, Now.ToString, "Pageload EnachResponse_Trust", rspval)
            ' If the exception happens after success was confirmed, the success panel stays
            ' visible and the failure panel is not added.
            If str <> "0300" Then
                divFailure.Style.Add("display", "true")
                lblRefNo.InnerText = batchref
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Only Reqrefno, ErrDesc, ErrSrc, DateTime, ErrIn and callid vary; the labels and "DATALAYER"
    ''' are fixed text.
    ''' </summary>
    Public Sub WriteLog_WithRef_webhook(ByVal Reqrefno As String, ByVal ErrDesc As String, ByVal ErrSrc As String, ByVal DateTime As DateTime, ByVal ErrIn As String, ByVal callid As String)
        ' The folder sits under the application base directory and is created on first use.
        If Not Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk") Then
            Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "\LogFileBilldesk")
        End If
        ' The timestamp uses a 12-hour clock with no AM/PM marker, so the GUID suffix is what
        ' keeps every file name unique, even for two calls in the same second.
        Dim ErrWrite As StreamWriter = File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "\\LogFileBilldesk\\" & "ErrorFile" & Date.Now.ToString("ddMMMyyyyhhmmss") & "_" & System.Guid.NewGuid().ToString("N") & ".log")
        Dim sbError As New System.Text.StringBuilder("")
        sbError.Append("Error Date      :" & vbTab & Now & vbCrLf)
        sbError.Append("Module          " & ":DATALAYER" & vbCrLf)
        sbError.Append("User Reqrefno   " & ":" & Reqrefno & vbCrLf)
        sbError.Append("User Info       " & ":" & ErrDesc & vbCrLf)
        sbError.Append("Error Desc      " & ":" & ErrSrc & vbCrLf)
        sbError.Append("Other Info      " & ":" & DateTime & vbCrLf)
        sbError.Append("Error In        " & ":" & ErrIn & vbCrLf)
        sbError.Append("Parameter Info  " & ":" & callid & vbCrLf)
        sbError.Append("*********************************************************************")
        ErrWrite.WriteLine(sbError.ToString)
        ErrWrite.Close()

        If ErrWrite Is Nothing Then
            ErrWrite.Close()
            ErrWrite = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds an HTML confirmation from row 0 of dsgetdata.Tables(1) and sends it through the
    ''' CDO.Message COM object, using SMTP settings from appSettings. Any failure, such as a missing
    ''' key, a missing table, row or column, or an unparsable entry date, is caught and logged under
    ''' "send_InvMail_enach", and no mail is sent.
    ''' </summary>
    Function eNachRegistrationConfirmationMailToInvestor(ByVal dsgetdata As DataSet, ByVal attachment As String) As String
        Dim strllsfeedback As String
        Dim emailinvhoroscope1 As String
        Dim dtEntdt As String
        Dim strTotalSIPAmt As String
        Dim strBankAcc As String
        Dim strwatsappmessage As String
        Dim strTranRefNo As String
        Dim strWatappLink As String

        Dim strdate As String, strIhestin As String
        Dim strclosingamt As String, iamt As String, imsg As String
        Dim tmode As String

        Dim strBody As New StringBuilder()
        Dim strFeedBack As String, strSwpdetails As String
        Dim smtp As New SmtpClient()
        Dim Msg As New MailMessage()
        Dim NewMailString As String
        NewMailString = System.Web.HttpUtility.UrlDecode(NewMailString)
        Dim emailfrominvhoroscope As String
        Dim emailfrominvhoroscope1 As String
        Dim emailinvhoroscope As String
        Dim invpan As String
        Dim errormsg As String
        Dim imsg1 As String
        Dim tempbody As String
        Dim strScheme As String

        emailfrominvhoroscope = ""
        emailinvhoroscope = ""
        invpan = ""
        Try
            Dim enachfromemail As String = "enach@mail.example"

            ' Each ToString on a missing appSettings key throws, which skips the whole mail.
            Dim strServer As String = ConfigurationManager.AppSettings("Server").ToString
            Dim strSendUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString
            Dim strPassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString
            Dim strServerPort As String = ConfigurationManager.AppSettings("smtpserverport").ToString
            Dim strsendusing As String = ConfigurationManager.AppSettings("sendusing").ToString
            Dim strsmtpauthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString
            Dim FromEmailId As String = ConfigurationManager.AppSettings("TRUSTFrmEmailId").ToString
            Dim enachmailbccid As String = ConfigurationManager.AppSettings("LinkMailBCC").ToString '-----Add bcc
            ' When the customer name is empty, the greeting falls back to "Investor", while the
            ' table row shows the empty value.
            Dim invname As String = If(dsgetdata.Tables(1).Rows(0)("en_customername").ToString() <> "", dsgetdata.Tables(1).Rows(0)("en_customername").ToString(), "")
            invpan = dsgetdata.Tables(1).Rows(0)("en_pan").ToString()
            Dim bank As String = dsgetdata.Tables(1).Rows(0)("en_BankId").ToString()
            Dim accno As String = dsgetdata.Tables(1).Rows(0)("en_Accountnumber").ToString()
            Dim esdate As String = dsgetdata.Tables(1).Rows(0)("en_StartDate").ToString()
            Dim eedate As String = dsgetdata.Tables(1).Rows(0)("en_EndDate").ToString()
            Dim txnamt As String = dsgetdata.Tables(1).Rows(0)("en_TxnAmount").ToString()
            Dim umrn As String = dsgetdata.Tables(1).Rows(0)("en_umrn").ToString()
            Dim refno As String = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            ' DateTime.Parse uses the current culture; a value it cannot parse throws before any
            ' mail is sent.
            Dim tranDt As String = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("en_entdt").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            Dim invemail As String = dsgetdata.Tables(1).Rows(0)("en_email").ToString()
            Dim mobileno As String = dsgetdata.Tables(1).Rows(0)("en_contact").ToString()
            Dim siamount As String = dsgetdata.Tables(1).Rows(0)("en_SIAmount").ToString()


            If invname <> "" Then
                strBody.Append("<html><br>Dear <b>" + invname + " ,</b>")

            Else
                strBody.Append("<html><br>Dear <b>Investor</b>")
            End If
            strBody.Append("<br/>")

            strBody.Append("<br/>")
            strBody.Append("<br><span><style='font-family:trebuchet ms;font-size:13px'>We would like to inform you that your request for e-NACH registration has been successfully completed with the bank with following details: </style></span></b>")


            strBody.Append("<br/>")
            strBody.Append("<br/>")
            strBody.Append("<table width='65%' border='1'>")
            strBody.Append("<tr><td>Investor Name</td><td>" + invname + "</td></tr>")
            strBody.Append("<tr><td>PAN No</td><td>" + invpan + "</td></tr>")
            strBody.Append("<tr><td>Bank Name</td><td>" + bank + "</td></tr>")
            strBody.Append("<tr><td>Bank A.C No</td><td>" + accno + "</td></tr>")
            strBody.Append("<tr><td>eNACH Start Date</td><td>" + esdate + "</td></tr>")
            strBody.Append("<tr><td>eNACH End Date</td><td>" + eedate + "</td></tr>")
            strBody.Append("<tr><td>Mobile Number</td><td>" + mobileno + "</td></tr>")
            strBody.Append("<tr><td>Transaction Limit Amount</td><td>" + siamount + "</td></tr>")
            strBody.Append("<tr><td>Pay Mode Type</td><td>eNACH</td></tr>")
            strBody.Append("<tr><td>UMRN No</td><td>" + umrn + "</td></tr></table>")
            strBody.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>You can now start transacting with the above mentioned e-NACH.</style></span> ")
            strBody.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>You will be able to use this e-Nach mandate to make investments in all folios where the bank mandate on which this e-Nach drawn is registered. We therefore strongly recommend to register this bank mandate in all your folios.</style></span> ")
            strBody.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>Happy Investing! </style></span> ")
            strBody.Append("<br><br> <span> <style='style='font-family:trebuchet ms;font-size:13px'>Should you have any clarifications, please call your financial advisor or please feel free to call us at 1800 000 0000 Monday to Saturday between 9.00 am and 7.00 pm or email us at " + FromEmailId + "</span> ")
            strBody.Append("<br>&nbsp;")
            strBody.Append("<br>Warm Regards,")
            strBody.Append("<br>Customer Service")
            strBody.Append("<br>Sample Fund House")
            strBody.Append("<br>Registrar: Example Registry Services")
            strBody.Append("</body></html>")

            Dim myCDO As Object
            myCDO = CreateObject("CDO.Message")

            ' The CDO configuration fields mirror the SMTP settings read above, and Update must be
            ' called to commit them before Send.
            With myCDO.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = strServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = strServerPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = strsendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = strsmtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = strSendUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = strPassword
                .Update()
            End With
            With myCDO.Fields
                ' The custom header tags the message with fixed text plus the account number and
                ' en_ihno value, joined by underscores.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "enach_invmail_" + strTranRefNo + "_" + accno + "_" + refno
                .Update()
            End With

            With myCDO
                'Set the message properties
                .From = FromEmailId
                .[To] = invemail
                .bcc = enachmailbccid
                '-----------Add bcc
                If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                    emailfrominvhoroscope = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
                End If
                If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                    emailinvhoroscope = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
                End If

                ' The subject carries the PAN, so an empty en_pan yields a subject that ends after
                ' "PAN ".
                .subject = "Successful registration of your e-NACH request for PAN " & invpan

                .htmlBody = strBody.ToString()
                'Send the message!
                .Send()
            End With
            ' The test reads a MailMessage created at the top of the function, not the CDO message
            ' that was sent. The tables it renames belong to the caller's DataSet object, so the
            ' new names are visible to the caller.
            imsg = CInt(Msg.DeliveryNotificationOptions)
            If imsg = "0" Then
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If
            Else
            End If
            myCDO = Nothing
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "send_InvMail_enach", "")
        End Try
        Return emailinvhoroscope1
    End Function


    ''' <summary>
    ''' Passing False to Redirect and then calling CompleteRequest ends the request without the
    ''' ThreadAbortException that Redirect(url) would raise. A missing "TrustenachbackbtnURL" key
    ''' throws on ToString, and the error is logged instead.
    ''' </summary>
    Protected Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Try
            Dim backtempurl = ConfigurationManager.AppSettings("TrustenachbackbtnURL").ToString()
            Response.Redirect(backtempurl, False)
            Context.ApplicationInstance.CompleteRequest()
        Catch ex As Exception
            obj1.WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "Back button", "Back button")
        End Try
    End Sub
End Class
