' Builds and sends eNACH mandate notification mail and reads or writes eNACH records through
' stored procedures. The mail method reads the first row of the second table of a supplied DataSet
' and builds an HTML body. A one-letter flag chooses its greeting, detail rows, sign-off, sender
' and subject, and a late-bound CDO message set up from AppSettings sends it. The OTP-link method
' may first email an OTP found by folio, then logs an SMS that carries the eNACH link. The other
' two methods store a UMRN and fetch mandate data. Each database method fills a DataSet and
' renames its first two tables Dtinformation and DtData, and every method catches its own
' exceptions and reports them through WriteLog.
Imports DotNetIntegrationKit
Imports System.Web
Imports Microsoft.JScript
Imports System.Text
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports Newtonsoft
Partial Public Class GetData

    ''' <summary>
    ''' Sends the distributor or RM mail for a newly started eNACH registration. It always returns
    ''' Nothing, whether or not the send succeeds, so callers get no status back. The attachment,
    ''' userid, url, pangno and Os parameters are not read here. Only dsgetdata and invdistflag
    ''' shape the output. invdistflag is upper-cased before every comparison, so "g" and "G" behave
    ''' the same, but a Nothing flag throws and ends up in the catch block.
    ''' </summary>
    Function send_DistMail_New_enach(ByVal dsgetdata As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, ByVal pangno As String, ByVal Os As String, ByVal invdistflag As String) As String
        Dim emailid, euinholder_email, euinholder_name, gAmcArnNumber, gAmcName, cRTANam, cAGTcod, cKioskCod, wRtaName, wAgtCode, wRateCodes As String
        Dim euinholder, euinholder_holdername As String
        Dim sm As New System.Net.Mail.SmtpClient
        Dim enach_flag, KIbno, KOtm_no, KOtm_flg, KOtm_code As String
        enach_flag = ""
        KIbno = ""

        Dim smsg As New System.Net.Mail.MailMessage
        Dim status As String
        emailid = System.Web.HttpUtility.UrlDecode(emailid)
        Dim rrnno, arnno, euin, rtn_msg, err_code, sipdt, sipdtnew, cvlkycmsg, invname, acno, panno, emialid, arncode, euincode, amc, uniqueid, rmName As String
        Dim topupamt, topremark, topreference, euinmode, remark, ihno2, sipcommencing, startdate, enddate, txnamount As String
        Dim sb As New System.Text.StringBuilder
        Dim statusmessage, cust_name, ihno, date1, euinholder_flag, distributor_name, customerid As String
        Dim distributoremail, rm_cc_emailid As String
        Dim fromEmailid_NEW_distributorKboltgo, fromemail, fromEmailidDistributor, bccEmailids, bbcEmailid As String
        Dim statusmessage1 As String
        statusmessage = ""
        cust_name = ""
        Try
            bbcEmailid = "pins@mailer.example"
            ' Each setting is read with ToString on the AppSettings result. A missing key
            ' therefore throws here, before any body is built, and the failure is only logged.
            Dim serverName As String = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            Dim UserName As String = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim Pwd As String = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim port As String = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            fromemail = System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString()
            fromEmailidDistributor = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            bccEmailids = System.Configuration.ConfigurationManager.AppSettings("TalteviaBccMailids").ToString()
            fromEmailid_NEW_distributorKboltgo = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            rmName = ""
            Dim email_body As New StringBuilder
            ihno = ""
            ' All record data comes from Tables(1).Rows(0). A DataSet with fewer than two tables,
            ' or an empty second table, throws here and no mail goes out.
            invname = If(dsgetdata.Tables(1).Rows(0)("en_customername").ToString() <> "", dsgetdata.Tables(1).Rows(0)("en_customername").ToString(), "")
            customerid = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            ' The entry date is parsed with the current culture and then rewritten as
            ' day-month-year with a 12-hour clock and AM/PM marker. An unparseable value throws
            ' and aborts the send.
            date1 = DateTime.Parse(dsgetdata.Tables(1).Rows(0)("en_entdt").ToString().Trim()).ToString("dd-MM-yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            acno = dsgetdata.Tables(1).Rows(0)("en_acno").ToString()
            panno = dsgetdata.Tables(1).Rows(0)("en_pan").ToString()
            emailid = dsgetdata.Tables(1).Rows(0)("en_email").ToString()
            ' The following columns are optional. When a column is absent, its variable stays
            ' Nothing, and the string concatenations below render it as empty text rather than
            ' failing. rrnno and err_code both take the en_ihno value.
            If dsgetdata.Tables(1).Columns.Contains("en_arncode") Then
                arncode = dsgetdata.Tables(1).Rows(0)("en_arncode").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_euincode") Then
                euin = dsgetdata.Tables(1).Rows(0)("en_euincode").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("agent_name") Then
                distributor_name = dsgetdata.Tables(1).Rows(0)("agent_name").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("agentemail") Then
                distributoremail = dsgetdata.Tables(1).Rows(0)("agentemail").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                rrnno = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_ihno") Then
                err_code = dsgetdata.Tables(1).Rows(0)("en_ihno").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_StartDate") Then
                startdate = dsgetdata.Tables(1).Rows(0)("en_StartDate").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_EndDate") Then
                enddate = dsgetdata.Tables(1).Rows(0)("en_EndDate").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("en_TxnAmount") Then
                txnamount = dsgetdata.Tables(1).Rows(0)("en_TxnAmount").ToString()
            End If
            If dsgetdata.Tables(1).Columns.Contains("rmname") Then
                rmName = dsgetdata.Tables(1).Rows(0)("rmname").ToString()
            End If
            ' Flag G addresses the relationship manager by rmname. Every other flag addresses the
            ' agent_name value.
            If invdistflag.ToUpper = "G" Then
                email_body.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + rmName + " ,</b></td></tr>")
            Else
                email_body.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + distributor_name + " ,</b></td></tr>")

            End If
            email_body.Append("<tr><td>&nbsp;</td></tr>")
            email_body.Append("<tr><td><br></td></tr>")
            ' Flag G uses the KBOLT GO team wording, and every other flag uses the
            ' distributor-services wording. The same split decides the sign-off, sender, header
            ' tag and subject further down.
            If invdistflag.ToUpper = "G" Then
                email_body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix KBOLT GO Team! </span> </td></tr>")
                email_body.Append("<tr><td>&nbsp;</td></tr>")

                email_body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix's KBOLT GO initiated transaction facility.</span></td></tr>")
            Else
                email_body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix Distributor Services Team!</span> </td></tr>")
                email_body.Append("<tr><td>&nbsp;</td></tr>")

                email_body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix's distributor initiated transaction facility.</span></td></tr>")
            End If
            email_body.Append("<tr><td>&nbsp;</td></tr>")
            ' The 24-hour validity notice is fixed text. Nothing in this method checks or enforces
            ' that window.
            email_body.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>Please note that the eNACH authorization link sent to your investor would be active only For 24 hours, post which you may have to reinitiate the transaction for investor authorisation.</td></tr>")
            email_body.Append("<tr><td>&nbsp;</td></tr>")

            email_body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the transaction initiated by you:-</span></td></tr>")
            email_body.Append("<tr><td>&nbsp;</td></tr>")

            ' Flags A and W add the distributor name and ARN code as rows of the outer table,
            ' before the bordered detail table opens.
            If invdistflag.ToUpper = "A" Or invdistflag.ToUpper = "W" Then
                email_body.Append("<tr><td>Distributor Name</td><td>" + distributor_name + "</td></tr>")
                email_body.Append("<tr><td>ARN Code</td><td>" + arncode + "</td></tr>")
            End If
            ' Flag M gets the fuller detail table, with folio, maximum amount, distributor, start
            ' and end dates, and registration type. Every other flag, G included, gets the shorter
            ' table with investor name and transaction type. Values are inserted into the HTML as
            ' they are, without encoding.
            If invdistflag.ToUpper = "M" Then

                email_body.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" + rrnno + "</td></tr>")
                email_body.Append("<tr><td>Folio Number</td><td>" + acno + "</td></tr>")
                email_body.Append("<tr><td>Transaction Initiated On</td><td>" + date1 + "</td></tr>")
                email_body.Append("<tr><td>Maximum Amount</td><td>Rs." + txnamount + " /-</td></tr>")
                email_body.Append("<tr><td>Distributor Name</td><td>" +
                                                               distributor_name + "</td></tr>")
                email_body.Append("<tr><td>PAN Number</td><td>" + panno + "</td></tr>")
                email_body.Append("<tr><td>Start Date</td><td>" + startdate + " </td></tr>")
                email_body.Append("<tr><td>End Date</td><td>" + enddate + " </td></tr>")
                email_body.Append("<tr><td>Registration Type</td><td>eNACH' (OTM – One Time Mandate) Registration</td></tr>")
                email_body.Append("<tr><td>Investor Contact Details</td><td>" + emailid + "</td></tr></table>")
            Else


                email_body.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" + rrnno + "</td></tr>")
                email_body.Append("<tr><td>Transaction Initiated On</td><td>" + date1 + "</td></tr>")
                email_body.Append("<tr><td>Investor Name</td><td>" + invname + "</td></tr>")
                email_body.Append("<tr><td>PAN Number</td><td>" + panno + "</td></tr>")
                email_body.Append("<tr><td>Transaction Type</td><td>eNACH(OTM - One Time Mandate) Registration </td></tr>")
                email_body.Append("<tr><td>Investor Contact Details</td><td>" + emailid + "</td></tr></table>")

            End If

            ' The G sign-off points queries to the KBOLT GO sender address from configuration.
            ' Other flags point to the frmEmailid setting and then to a fixed customer-care
            ' address.
            If invdistflag.ToUpper = "G" Then
                email_body.Append("<table><tr><td><span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at " + fromEmailid_NEW_distributorKboltgo + " for further assistance. </span> </td></tr>")
                email_body.Append("<tr><td>&nbsp;</td></tr>")
                email_body.Append("<tr><td>Regards,</td></tr>")
                email_body.Append("<tr><td>KBOLT GO Team </td></tr>")
                email_body.Append("<tr><td><span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " + fromEmailid_NEW_distributorKboltgo + " for further assistance.</span> </td></tr></table>")
            Else

                email_body.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at " + fromemail + " for further assistance. </span>")
                email_body.Append("<br> &nbsp;")

                email_body.Append("<br>Warm Regards,")
                email_body.Append("<br> Team-Investor Relations")

                email_body.Append("<br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " + "customercare@fundhouse.example" + "  for further assistance.</span>")
            End If
            email_body.Append("</body></html>")
            Dim ObjMsg As Object
            ' CDO.Message is created late-bound, so its members are resolved only at run time. A
            ' misspelt member or a missing CDO component surfaces as an exception caught below.
            ObjMsg = CreateObject("CDO.Message")
            With ObjMsg.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = serverName
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = port ' Or port as appropriate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = UserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = Pwd
                ' Update commits the configuration fields to the message. Fields set without it
                ' would not be used by Send.
                .Update()
            End With
            With ObjMsg.Fields
                If invdistflag.ToUpper = "G" Then
                    ' The X-APIHEADER header tags the mail with a channel prefix, followed by
                    ' uniqueid, folio and reference joined by underscores. With folio F1 and
                    ' reference R9 the suffix ends in _F1_R9.
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "Kboltgo_enach_send_DistMail_" + uniqueid + "_" + acno + "_" + rrnno
                Else
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "KFinkart_enach_send_DistMail_" + uniqueid + "_" + acno + "_" + rrnno
                End If
                .Update()
            End With

            If invdistflag.ToUpper = "G" Then
                ObjMsg.From = fromEmailid_NEW_distributorKboltgo
            Else
                ObjMsg.From = fromEmailidDistributor
            End If

            ' The recipient is always the agentemail value, including for flag G. If that column
            ' is absent, To is left empty. The bcc list is the TalteviaBccMailids setting.
            ObjMsg.To = distributoremail
            ObjMsg.bcc = bccEmailids

            If invdistflag.ToUpper = "G" Then
                ObjMsg.subject = "RM Initiated eNACH Registration – Ref " + rrnno
            Else
                ObjMsg.subject = "Distributor Initiated eNACH Registration – Ref " + rrnno
            End If

            ObjMsg.htmlBody = email_body.ToString
            ObjMsg.Send()
            ' This reads DeliveryNotificationOptions from the separate, never-sent MailMessage
            ' object rather than from the CDO message just sent. When its text is "0", the input
            ' DataSet's tables are renamed in place, so the caller's DataSet is changed as a side
            ' effect.
            Dim deliveryOptions = smsg.DeliveryNotificationOptions
            Dim deliveryStatus As String
            deliveryStatus = CStr(deliveryOptions)
            If deliveryStatus = "0" Then
                If dsgetdata.Tables.Count > 1 Then
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                    dsgetdata.Tables(1).TableName = "DtData"
                Else
                    dsgetdata.Tables(0).TableName = "Dtinformation"
                End If

            End If
            ObjMsg = Nothing
        Catch ex As Exception
            ' Any failure, whether configuration, data or send, is only logged under the name
            ' send_DistMail_enach, and execution then falls through to the same Nothing return.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "send_DistMail_enach", "")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sends the investor the eNACH registration link by logging an SMS through
    ''' KTrack_Mob_InsertSMSLog_V17. For the listed transaction types it first emails the OTP to the
    ''' folio's address. It returns the procedure's result sets, or the GetErrorcode DataSet when
    ''' anything throws.
    ''' </summary>
    Function KTrack_GenerateOTP_URL_enach(ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal TranNo As String, ByVal URL As String, transType_OTP As String, pan As String, Optional ByVal Distflag As String = "") As DataSet

        Dim dr As DataSet
        Dim ObjEncodeDecode As EncodingDecoding
        Try
            Dim dsEmailData As DataSet
            Dim dsAddress As DataSet

            ' The email OTP is sent only when three conditions hold: the type is one of these nine
            ' codes, compared upper-cased; a folio is given; and fn_getEmailbyFolio returns a
            ' first row with a non-empty Email. Otherwise this step is skipped silently and the
            ' SMS log still runs.
            If transType_OTP.ToUpper = "REDEMPTION" Or transType_OTP.ToUpper = "SWITCH" Or transType_OTP.ToUpper = "ISIP" Or transType_OTP.ToUpper = "SWP" Or transType_OTP.ToUpper = "STP" Or transType_OTP.ToUpper = "SIPC" Or transType_OTP.ToUpper = "PAUS" Or transType_OTP.ToUpper = "STPC" Or transType_OTP.ToUpper = "SWPC" Then
                If Folio <> "" Then
                    dsAddress = fn_getEmailbyFolio(Fund, Folio, pan)
                    If dsAddress.Tables.Count > 0 And dsAddress.Tables(0).Rows.Count > 0 Then
                        If dsAddress.Tables(0).Rows(0)("Email").ToString() <> "" Then
                            fnEmailOTP_byfolio(dsAddress.Tables(0).Rows(0)("Email").ToString(), OtpPin, TranType, transType_OTP, "", "", Distflag, "")
                        End If
                    End If
                End If
            End If

            ' For VB strings, comparing with "" and with Nothing are equivalent, so an empty or
            ' Nothing mobile number is sent to the procedure as "0".
            If MobileNo = "" Or MobileNo = Nothing Then
                MobileNo = "0"
            End If
            ObjEncodeDecode = New EncodingDecoding
            Dim dataset As New DataSet
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim ConLanrodex As String
            ConLanrodex = System.Configuration.ConfigurationManager.AppSettings("MFDWEB").ToString
            ' The MFDWEB setting holds an encoded connection string. It is decoded with the
            ' KBCONSTR key before the connection is built. SqlDataAdapter.Fill opens and closes
            ' this connection itself.
            Dim con As New SqlConnection(ObjEncodeDecode.TamperProofStringDecode(ConLanrodex, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("KTrack_Mob_InsertSMSLog_V17", con)
            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = Folio
            ' The fund parameter is the fixed text LANRODEX, and the IHNo parameter is the fixed
            ' text "0". The Fund argument is used only for the email lookup and the error log.
            ad.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = "LANRODEX"
            ad.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = TranNo
            ad.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = TranType
            ad.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            ad.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            ad.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin
            ' Each ampersand in the link is rewritten before it goes into the message text, so
            ' a=1&b=2 becomes a=1%26amp;b=2. The assembled message must fit the 500-character
            ' @i_Msg parameter.
            URL = (URL).Replace("&", "%26amp;")
            ad.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 500).Value = "Dear Investor, Please Click here to register eNACH (KOTM) - " + URL + " - NorvaNix"
            ' The command timeout is in seconds, so a slow procedure can hold this call for up to
            ' 1000 seconds.
            ad.SelectCommand.CommandTimeout = 1000
            ad.Fill(dataset)
            ' Table naming follows one pattern across all three database methods. With two or more
            ' tables, the first two are renamed and the rest keep their default names. With
            ' exactly one table, only it is renamed. If the procedure returns no table, Tables(0)
            ' throws and the catch path is taken.
            If dataset.Tables.Count > 1 Then
                dataset.Tables(0).TableName = "Dtinformation"
                dataset.Tables(1).TableName = "DtData"
            Else
                dataset.Tables(0).TableName = "Dtinformation"
            End If
            Return (dataset)
        Catch ex As Exception
            ' The OTP is written to the log as asterisks, while fund, folio, mobile number and
            ' type are logged as given.
            WriteLog(ex.Message, ex.Source, System.DateTime.Now.ToString(), "KTrack_GenerateOTP ", Fund + "," + Folio + "," + "******" + "," + MobileNo + "," + TranType)

            Return (GetErrorcode(100, "Error occured while processing the Request"))
        End Try
    End Function
    ''' <summary>
    ''' Stores the bank mandate reference (UMRN) against a transaction number. It returns Nothing
    ''' when anything fails, after logging the failure.
    ''' </summary>
    Function fun_UpdateuEnachUMRNno(ByVal ihno As String, ByVal umrnno As String, ByVal customfund As String) As DataSet
        Try
            Dim dataset As New DataSet
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim ConLanrodex As String
            ' The UMRN update and the mandate fetch both use the KBOLT connection setting, decoded
            ' with the same key as the SMS log's MFDWEB setting.
            ConLanrodex = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(ConLanrodex, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("ktrack_EnachBilldesk_umrn", con)

            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 150).Value = ihno
            ad.SelectCommand.Parameters.Add("@umrn", SqlDbType.VarChar, 150).Value = umrnno
            ' @bnk_flag is always sent as Y. @customfund is declared with a size of 10, unlike the
            ' 150 used for the other parameters.
            ad.SelectCommand.Parameters.Add("@bnk_flag", SqlDbType.VarChar, 150).Value = "Y"
            ad.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ad.SelectCommand.CommandTimeout = 1000
            ad.Fill(dataset)

            If dataset.Tables.Count > 1 Then
                dataset.Tables(0).TableName = "Dtinformation"
                dataset.Tables(1).TableName = "DtData"
            Else
                dataset.Tables(0).TableName = "Dtinformation"
            End If
            Return (dataset)
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "fun_UpdateuEnachUMRNno", ihno)
            ' The catch path assigns no return value, so the function yields Nothing. Callers must
            ' check for Nothing before reading tables.
            params = Nothing

        Finally
            ' The Finally block clears dsSub on both the success and the failure path. It runs
            ' after the Return value has already been chosen.
            dsSub = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Fetches the stored eNACH mandate record for a transaction number through
    ''' ktrack_EnachBilldesk_get. Only ihno is sent to the procedure, and the fund argument is not
    ''' used. It returns the renamed result sets, or Nothing after logging when anything throws,
    ''' including when no table comes back.
    ''' </summary>
    Function fun_getEmandatedata(ByVal fund As String, ByVal ihno As String) As DataSet
        Try
            Dim dataset As New DataSet
            Dim cmd As New System.Data.SqlClient.SqlCommand
            Dim ConLanrodex As String
            ConLanrodex = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con As New SqlConnection(TamperProofStringDecode(ConLanrodex, "KBCONSTR"))
            Dim ad As New SqlDataAdapter("ktrack_EnachBilldesk_get", con)

            ad.SelectCommand.CommandType = CommandType.StoredProcedure
            ad.SelectCommand.Parameters.Add("@ihno", SqlDbType.VarChar, 150).Value = ihno
            ad.SelectCommand.CommandTimeout = 1000
            ad.Fill(dataset)

            If dataset.Tables.Count > 1 Then
                dataset.Tables(0).TableName = "Dtinformation"
                dataset.Tables(1).TableName = "DtData"
            Else
                dataset.Tables(0).TableName = "Dtinformation"
            End If
            Return (dataset)
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "fun_getEmandatedata", ihno)
            ' As in the UMRN update, the catch path sets the class-level params to Nothing and
            ' returns no DataSet, so the caller receives Nothing.
            params = Nothing

        Finally
            ' dsSub is cleared here on every exit, so any value held there before this call does
            ' not survive it.
            dsSub = Nothing

        End Try
    End Function
End Class
