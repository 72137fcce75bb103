Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Handles the return from a payment gateway: the posted "msg" value is verified and decrypted into
''' pipe-separated key=value pairs, written to a per-request text file and parsed into the txn_* and
''' tpsl_* fields. Page_Load drives the flow. rtnbilldeskparams decrypts the response and stores it
''' in session, then Page_Load parses it again and derives crdate. On first load, BilldeskTracking
''' logs the string and GetBilldeskInformation records a success or failure row, shows the matching
''' panel and mails or logs a notice. Every step reads instance fields set by earlier steps, so call
''' order matters.
''' </summary>
Public Class mobilePaymentConfirmation
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared result set for the database methods; BilldeskTracking, SuccessConfirmation and
    ''' failureConfirmation each replace it with a new DataSet, so it holds only the last call's
    ''' tables.
    ''' </summary>
    Dim dsgetdata As System.Data.DataSet
    Dim splittedValue As String()
    Dim Fund As String
    Dim TXT_requesttype As String
    Dim TXT_merchantcode As String
    Dim TXT_MerchantTxnRefNo As String
    Dim TXT_ITC As String
    Dim bankid As String
    Dim schinfo As String
    Dim TXT_Amount As String
    Dim TXT_Currencycode As String
    Dim TXT_uniqueCustomerID As String
    Dim TXT_returnURL As String
    Dim TXT_StoSreturnURL As String
    Dim TXT_TPSLTXNID As String
    Dim TXT_Shoppingcartdetails As String
    Dim TXT_Email As String
    Dim TXT_mobileNo As String
    Dim TXT_Bankcode As String
    Dim TXT_AccountNo As String
    Dim TXT_CardID As String
    Dim TXT_customerName As String
    Dim TXT_IsKey As String
    Dim TXT_IsIv As String
    Dim TXT_TxnDate As String
    Dim TXT_FolioNo As String
    ''' <summary>
    ''' Raw, still-encrypted "msg" value from the request; Sendbilldeskstring_fail mails this rather
    ''' than the decrypted string.
    ''' </summary>
    Dim responseValue As String
    Dim scheme As String
    Dim plan As String
    Dim Opt As String
    Dim Acno As String
    Dim EmailID As String
    Dim TxnType As String
    Dim TXT_BankAccountNo As String
    Dim txn_msg As String
    Dim txn_err_msg As String
    Dim clnt_txn_ref As String
    Dim clnt_rqst_meta As String
    Dim tpsl_txn_time As String
    Dim tpsl_rfnd_id As String
    Dim bal_amt As String
    Dim rqst_token As String
    Dim txn_status As String
    Dim tpsl_bank_cd As String
    Dim tpsl_txn_id As String
    ''' <summary>
    ''' Decrypted response read back from Session("outputValues") in Page_Load; BilldeskTracking
    ''' stores it and Sendbilldeskstring_sucess mails it.
    ''' </summary>
    Dim res As String
    Dim SchDesc As String
    Dim FundDesc As String
    Dim DisplayResult As String
    Dim Validate As String
    ''' <summary>
    ''' Output of VerifyPGResponse; stays Nothing when the request carries no "msg", which both
    ''' rtnbilldeskparams and Page_Load treat like an "ERROR" result and stop.
    ''' </summary>
    Dim ResponseDecrypt As String
    Dim strPGTxnStatusCode As String
    ''' <summary>
    ''' These default to empty so that a key absent from the response leaves its value empty; an
    ''' empty status then falls into the failure branch of rtnbilldeskparams.
    ''' </summary>
    Dim strPG_TxnStatus As String = String.Empty
    Dim strPG_ClintTxnRefNo As String = String.Empty
    Dim strPG_TPSLTxnBankCode As String = String.Empty
    Dim strPG_TPSLTxnID As String = String.Empty
    Dim strPG_TxnAmount As String = String.Empty
    Dim strPG_TxnDateTime As String = String.Empty
    Dim strPG_TxnDate As String = String.Empty
    Dim strPG_TxnTime As String = String.Empty
    Dim strPGResponse As String
    Dim strSplitDecryptedResponse() As String
    Dim strPGTxnString() As String
    Dim strArrPG_TxnDateTime() As String
    Dim finalSplittedValue() As String
    ''' <summary>
    ''' A new GUID per page instance, so each request writes its own Response_&lt;guid&gt;.txt and
    ''' concurrent callbacks never share a file.
    ''' </summary>
    Dim kt_isno As String = Guid.NewGuid().ToString()
    ''' <summary>
    ''' Filled from the txn_amt text, which VB converts from string to Double; for "11.00" this
    ''' holds 11, which ToString later writes as "11".
    ''' </summary>
    Dim txn_amt As Double
    Dim DateVal As String
    ''' <summary>
    ''' Transaction time as a month-first string, built in Page_Load and passed as the DateTime
    ''' parameter of both confirmation procedures.
    ''' </summary>
    Dim crdate As String

    ''' <summary>
    ''' Decrypts and validates the gateway response, saves it in session for Page_Load, builds the
    ''' Validate text and writes a diagnostic file. It must run before anything that reads
    ''' ResponseDecrypt or Session("SubmissionDate").
    ''' </summary>
    Sub rtnbilldeskparams()
        ' Request("msg") searches query string, form, cookies and server variables; a missing
        ' value becomes an empty string through Convert.ToString.
        strPGResponse = Convert.ToString(Request("msg"))

        Session("responseValue") = strPGResponse
        responseValue = strPGResponse
        ' Captured here so BilldeskTracking logs the time the response arrived, not the time the
        ' log call runs.
        Session("SubmissionDate") = DateTime.Now
        If strPGResponse <> "" Then
            DisplayResult = "Response :: " & strPGResponse
            Dim ObjRequestURL As DotNetIntegrationKit.RequestURL = New DotNetIntegrationKit.RequestURL()
            Dim VerifyResponse As String = Nothing
            ' Two verification modes: with a property file flagged in session the key material
            ' comes from the file at the FilePath app setting; otherwise the key and IV saved in
            ' session under IsKey and IsIv are used.
            If Not (String.IsNullOrEmpty(Convert.ToString(Session("PropertyFile")))) Then
                Dim filePath As String = ConfigurationManager.AppSettings("FilePath")
                Dim propertyFileName() As String = filePath.Split("\")
                Dim merchantId As String = Convert.ToString(Session("Merchant_Code"))
                VerifyResponse = ObjRequestURL.VerifyPGResponse(strPGResponse, filePath)
            Else
                Dim strIsKey As String = Convert.ToString(Session("IsKey"))
                Dim strIsIv As String = Convert.ToString(Session("IsIv"))

                VerifyResponse = ObjRequestURL.VerifyPGResponse(strPGResponse, strIsKey, strIsIv)

            End If
            ResponseDecrypt = VerifyResponse
            Session("outputValues") = ResponseDecrypt
            ' VerifyPGResponse signals failure with a string starting "ERROR"; that text becomes
            ' Validate, and parsing below is skipped.
            If VerifyResponse.StartsWith("ERROR") Then

                Validate = VerifyResponse
            Else

                strSplitDecryptedResponse = VerifyResponse.Split("|")
                GetPGRespnseData(strSplitDecryptedResponse)

                ' Both 0300 and 0200 produce a "Transaction Success" Validate text, but
                ' GetBilldeskInformation records success only for 0300, so 0200 is stored and
                ' shown as a failure.
                If strPG_TxnStatus = "0300" Then

                    Validate = "Transaction Success " & strPGTxnStatusCode

                ElseIf strPG_TxnStatus = "0200" Then

                    Validate = "Transaction Success " & strPGTxnStatusCode
                Else


                    ' On any other status the third pair is taken as the error text; for
                    ' "txn_err_msg=Declined" Validate becomes "Transaction Fail ERROR:Declined". A
                    ' response with fewer than three pairs raises here.
                    strPGTxnString = strSplitDecryptedResponse(2).Split("=")

                    Validate = "Transaction Fail ERROR:" & strPGTxnString(1)

                End If

            End If
        End If

        ' Also covers the empty-"msg" case, where ResponseDecrypt was never assigned.
        If ResponseDecrypt Is Nothing OrElse ResponseDecrypt.StartsWith("ERROR") Then
            Exit Sub
        End If
        splittedValue = ResponseDecrypt.Split("|")
        ' Each pass overwrites finalSplittedValue, so after the loop it holds only the split of
        ' the last pair.
        For Each item As String In splittedValue
            finalSplittedValue = item.Split("=")
        Next

        ' Fields are read by position, not by key: the response must list at least 12 pairs in
        ' this fixed order, each containing "=". A missing pair or "=" raises
        ' IndexOutOfRangeException, and a value that itself contains "=" is cut at its first "=".
        txn_status = splittedValue(0).Split("=")(1).ToString()

        txn_msg = splittedValue(1).Split("=")(1)

        txn_err_msg = splittedValue(2).Split("=")(1)
        clnt_txn_ref = splittedValue(3).Split("=")(1)

        tpsl_bank_cd = splittedValue(4).Split("=")(1).ToString()

        tpsl_txn_id = splittedValue(5).Split("=")(1).ToString()

        ' The amount text goes through a string-to-Double conversion; non-numeric text such as
        ' "NA" raises InvalidCastException.
        txn_amt = Convert.ToString(splittedValue(6).Split("=")(1))

        clnt_rqst_meta = splittedValue(7).Split("=")(1)

        tpsl_txn_time = splittedValue(8).Split("=")(1)

        tpsl_rfnd_id = splittedValue(9).Split("=")(1)

        bal_amt = splittedValue(10).Split("=")(1).ToString()

        rqst_token = splittedValue(11).Split("=")(1)

        ' Rebuilds the parsed pairs one per line, followed by a blank line and the Validate
        ' outcome, so the written file shows exactly what the positional parsing picked up.
        Dim RSP As String = "txn_status=" & txn_status.ToString() & Environment.NewLine & "txn_msg=" & txn_msg & Environment.NewLine & "txn_err_msg=" & txn_err_msg & Environment.NewLine & "clnt_txn_ref=" & clnt_txn_ref & Environment.NewLine & "tpsl_bank_cd=" & tpsl_bank_cd.ToString() & Environment.NewLine & "tpsl_txn_id=" & tpsl_txn_id.ToString() & Environment.NewLine & "txn_amt=" & txn_amt.ToString() & Environment.NewLine & "clnt_rqst_meta=" & clnt_rqst_meta & Environment.NewLine & "tpsl_txn_time=" & tpsl_txn_time & Environment.NewLine & "tpsl_rfnd_id=" & tpsl_rfnd_id & Environment.NewLine & "bal_amt=" & bal_amt & Environment.NewLine & "rqst_token=" & rqst_token & Environment.NewLine & Environment.NewLine & Validate
        Dim FinalString As String = DisplayResult & Environment.NewLine & Environment.NewLine & RSP


        ' Writes under the site's ~/Response/ folder; WriteAllText overwrites a same-named file
        ' and throws if the folder does not exist.
        System.IO.File.WriteAllText(System.IO.Path.Combine(System.Web.Hosting.HostingEnvironment.MapPath("~/Response/"), "Response_" & kt_isno & ".txt"), FinalString)
    End Sub
    ''' <summary>
    ''' Entry point: decrypt, parse, derive crdate, then on the first request only log and confirm.
    ''' Any exception is rethrown to ASP.NET unchanged.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Call rtnbilldeskparams()
            ' Failure covers an empty "msg" and a verification "ERROR"; only the failure panel is
            ' shown and no database work happens.
            If ResponseDecrypt Is Nothing OrElse ResponseDecrypt.StartsWith("ERROR") Then
                divFailure.Style.Add("display", "")
                Exit Sub
            End If
            ' Session("outputValues") holds the same decrypted string that rtnbilldeskparams
            ' parsed, so this parse yields the same field values.
            res = Session("outputValues")
            splittedValue = res.Split("|")


            ' Fixed request values used by the confirmation procedures and the log line;
            ' TXT_Amount is not taken from the response.
            TXT_merchantcode = "YOUR_MERCHANT_CODE"
            TXT_requesttype = "T"
            TXT_Amount = "11.00"
            TXT_Currencycode = "INR"
            txn_status = splittedValue(0).Split("=")(1).ToString()

            txn_msg = splittedValue(1).Split("=")(1)

            txn_err_msg = splittedValue(2).Split("=")(1)
            clnt_txn_ref = splittedValue(3).Split("=")(1)

            tpsl_bank_cd = splittedValue(4).Split("=")(1).ToString()

            tpsl_txn_id = splittedValue(5).Split("=")(1).ToString()

            txn_amt = Convert.ToString(splittedValue(6).Split("=")(1))

            clnt_rqst_meta = splittedValue(7).Split("=")(1)

            tpsl_txn_time = splittedValue(8).Split("=")(1)

            tpsl_rfnd_id = splittedValue(9).Split("=")(1)

            bal_amt = splittedValue(10).Split("=")(1).ToString()

            rqst_token = splittedValue(11).Split("=")(1)

            ' The gateway may send "NA" for the time, in which case the server's current time is
            ' used instead.
            If tpsl_txn_time = "NA" Then

                crdate = Format(Now(), "MM/dd/yyyy HH:mm:ss")

            Else
                ' Swaps the first two dash-separated parts: an input "A-B-C" becomes "B/A/C",
                ' turning a day-first "dd-MM-yyyy hh:mm:ss" into "MM/dd/yyyy hh:mm:ss". A time
                ' with fewer than two dashes raises IndexOutOfRangeException.
                crdate = tpsl_txn_time.Split("-")(1) & "/" & tpsl_txn_time.Split("-")(0) & "/" & tpsl_txn_time.Split("-")(2)

            End If

            ' Database writes and notifications run only on the initial GET/POST from the gateway,
            ' so postbacks from this page do not record the transaction again.
            If Page.IsPostBack = False Then
                Call BilldeskTracking()
                Call GetBilldeskInformation("166")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Logs the raw decrypted response and its submission time through a stored procedure. Errors
    ''' are stored in Session("Error") instead of thrown, so a logging failure never blocks the
    ''' confirmation that follows.
    ''' </summary>
    Private Sub BilldeskTracking()
        Try
            dsgetdata = New System.Data.DataSet()
            Dim cmddet As New SqlClient.SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            ' The connection string in app settings is MAC-signed; TamperProofStringDecode throws
            ' if it was altered, which the catch below records.
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim adpdet As New SqlClient.SqlDataAdapter("KTRACK_TechprocessTransactions_logsave", connection)
            adpdet.SelectCommand.CommandType = CommandType.StoredProcedure
            adpdet.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 5).Value = Fund
            adpdet.SelectCommand.Parameters.Add("@AppRefNo", SqlDbType.VarChar, 25).Value = tpsl_bank_cd
            adpdet.SelectCommand.Parameters.Add("@IHNo", SqlDbType.VarChar, 25).Value = ""
            adpdet.SelectCommand.Parameters.Add("@Branch", SqlDbType.VarChar, 10).Value = "WB99"
            adpdet.SelectCommand.Parameters.Add("@SubmissionString", SqlDbType.VarChar).Value = res
            adpdet.SelectCommand.Parameters.Add("@SubmissionDateTime", SqlDbType.DateTime).Value = Session("SubmissionDate")
            adpdet.SelectCommand.Parameters.Add("@SubmissionIPAddress", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.CommandTimeout = 1000
            ' Fill opens and closes the connection itself, so no explicit Open or Close is needed.
            adpdet.Fill(dsgetdata)

            If dsgetdata.Tables.Count > 0 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                If dsgetdata.Tables.Count > 1 Then dsgetdata.Tables(1).TableName = "DtData"
            Else
                Dim Errtbl As New DataTable
                Errtbl.Columns.Add("Error_Code")
                Errtbl.Columns.Add("Error_Message")
                Errtbl.Columns.Add("EncryptionFlag")
                Dim rowdet As DataRow = Errtbl.NewRow
                rowdet.Item("Error_Code") = ""
                rowdet.Item("Error_Message") = txn_err_msg
                rowdet.Item("EncryptionFlag") = ""
                Errtbl.Rows.Add(rowdet)
                dsgetdata.Tables.Add(Errtbl)
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If


        Catch ex As Exception
            ' Response.Redirect and Response.End abort the thread with this message; excluding it
            ' avoids recording a normal redirect as an error.
            If ex.Message <> "Thread was being aborted." Then
                Session("Error") = ex
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Fills the labels, then branches on txn_status: "0300" records a purchase confirmation and
    ''' shows the success panel; any other status records a failure and shows the failure panel.
    ''' Each path then sends its notification.
    ''' </summary>
    Private Sub GetBilldeskInformation(Fund As String)
        lblFundDesc.Text = FundDesc
        lblSch.Text = SchDesc
        lblTrnxrefNo.Text = tpsl_bank_cd
        lblTrnxErMsg.Text = txn_err_msg

        Dim _View As DataSet

        ' Sits outside the Try, so a database error here propagates to Page_Load and out of the
        ' page instead of landing in Session("Error").
        _View = fun_GetPurPending(Fund, tpsl_bank_cd)
        Try
            If txn_status = "0300" Then


                ' If this throws, the catch below stores the error and neither panel is made
                ' visible.
                SuccessConfirmation()

                divSucess.Style.Add("display", "")

                ' Set after SuccessConfirmation, so the gateway's clnt_txn_ref replaces any appno
                ' the procedure put in this label.
                lblRefno.Text = clnt_txn_ref
                Sendbilldeskstring_sucess(Fund)

            Else

                failureConfirmation()
                divFailure.Style.Add("display", "")
                Sendbilldeskstring_fail(Fund)
            End If


        Catch ex As Exception
            If ex.Message <> "Thread was being aborted." Then
                Session("Error") = ex
            End If
        Finally
        End Try



    End Sub
    ''' <summary>
    ''' Sends the decrypted response by mail when TXT_Email is set; otherwise appends a note to a
    ''' daily log file. Errors are kept in Session("Error") rather than thrown.
    ''' </summary>
    Public Sub Sendbilldeskstring_sucess(ByVal cfund As String)
        Try
            If Not TXT_Email = "" Then
                'Create the msg object to be sent
                Using msg As New System.Net.Mail.MailMessage
                    Using objMailConfig As New System.Net.Mail.SmtpClient
                    objMailConfig.Host = ConfigurationManager.AppSettings("Server").ToString()
                    objMailConfig.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                    objMailConfig.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString())
                    ' SMTP host, port, credentials and sender all come from app settings; a
                    ' missing key raises NullReferenceException at its ToString, caught below.
                    objMailConfig.EnableSsl = True
                    msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                    msg.To.Add(TXT_Email)
                    msg.Subject = "Bill desk string-Success" & txn_msg
                    Dim MailTextbody As Text.StringBuilder = New Text.StringBuilder
                    MailTextbody.Append(vbCrLf)
                    MailTextbody.Append("Billdesk Return string:" & vbTab & res & vbCrLf)
                    ' The body is plain text with CR/LF, but it is flagged as HTML, so mail
                    ' clients will not show the line breaks.
                    msg.IsBodyHtml = True
                    msg.Body = MailTextbody.ToString()
                    objMailConfig.Send(msg)
                    End Using
                End Using
            Else
                ' One file per day, e.g. LogFile\ErrorddMMMyyyy.log with the day's stamp; the
                ' LogFile folder must already exist under the application base directory.
                Dim sFilePath As String = System.AppDomain.CurrentDomain.BaseDirectory + "\\LogFile\\Error" + Date.Now.ToString("ddMMMyyyy") + ".log"
                If Not System.IO.File.Exists(sFilePath) Then
                    Try
                        ' Create returns an open stream; disposing it at once releases the handle
                        ' so the StreamWriter below can open the file.
                        System.IO.File.Create(sFilePath).Dispose()
                    Catch ex As Exception
                        Trace.Warn("Error Creating Log File")
                    End Try

                    Dim fs As New System.IO.StreamWriter(sFilePath, True)
                    fs.WriteLine(Environment.NewLine & "Error occured while sending mail. Email doesn't exist." & Environment.NewLine & "Error Date & Time: " & DateTime.Now)
                    fs.Close()
                Else
                    Dim fs1 As System.IO.StreamWriter = System.IO.File.AppendText(sFilePath)
                    fs1.WriteLine(Environment.NewLine & "Error occured while sending mail. Email doesn't exist." & Environment.NewLine & "Error Date & Time: " & DateTime.Now)
                    fs1.WriteLine("MerchantCode: " & TXT_merchantcode & " MerchantReferenceNo: " & tpsl_bank_cd & " Fund: " & cfund)
                    fs1.Close()
                End If
            End If
        Catch ex As Exception
            If ex.Message <> "Thread was being aborted." Then
                Session("Error") = ex
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Records a successful purchase through a stored procedure with the fixed fund code "166" and
    ''' shows appno, scheme and fund from its second result set. Exceptions are rethrown to
    ''' GetBilldeskInformation.
    ''' </summary>
    Function SuccessConfirmation()
        Try
            dsgetdata = New System.Data.DataSet()
            Dim cmddet As New SqlClient.SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim adpdet As New SqlClient.SqlDataAdapter("KTrack_AddPurConfirm_166", connection)

            adpdet.SelectCommand.CommandType = CommandType.StoredProcedure
            adpdet.SelectCommand.Parameters.Add("@i_Fundcode", SqlDbType.VarChar, 20).Value = "166"
            adpdet.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 20).Value = "0"
            adpdet.SelectCommand.Parameters.Add("@i_Appno", SqlDbType.VarChar, 20).Value = clnt_txn_ref
            adpdet.SelectCommand.Parameters.Add("@i_Bankrefno", SqlDbType.VarChar, 20).Value = TXT_Bankcode
            adpdet.SelectCommand.Parameters.Add("@i_Remark", SqlDbType.VarChar, 20).Value = txn_err_msg
            ' crdate is a string; it is converted to DateTime when the command runs, so it must be
            ' in a form SQL Server accepts.
            adpdet.SelectCommand.Parameters.Add("@i_Crdate", SqlDbType.DateTime).Value = crdate
            adpdet.SelectCommand.Parameters.Add("@i_MerchantID", SqlDbType.VarChar, 20).Value = TXT_merchantcode
            adpdet.SelectCommand.Parameters.Add("@i_CustomerID", SqlDbType.VarChar, 20).Value = TXT_customerName
            ' Each VarChar parameter has size 20, so ADO.NET sends only the first 20 characters of
            ' longer values such as long error messages.
            adpdet.SelectCommand.Parameters.Add("@i_TxnAmount", SqlDbType.VarChar, 20).Value = txn_amt
            adpdet.SelectCommand.Parameters.Add("@i_BankID", SqlDbType.VarChar, 20).Value = bankid
            adpdet.SelectCommand.Parameters.Add("@i_BankMerchantID", SqlDbType.VarChar, 20).Value = tpsl_bank_cd
            adpdet.SelectCommand.Parameters.Add("@i_TxnType", SqlDbType.VarChar, 20).Value = "T"
            adpdet.SelectCommand.Parameters.Add("@i_CurrencyName", SqlDbType.VarChar, 20).Value = TXT_Currencycode
            adpdet.SelectCommand.Parameters.Add("@i_ItemCode", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SecurityType", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SecurityID", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SecurityPassword", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SettlementType", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_ErrorStatus", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_ErrorDescription", SqlDbType.VarChar, 20).Value = txn_msg
            adpdet.SelectCommand.CommandTimeout = 1000
            adpdet.Fill(dsgetdata)

            ' With two or more result sets the second must have at least one row, otherwise
            ' Rows(0) raises and the exception goes back to the caller.
            If dsgetdata.Tables.Count > 1 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                dsgetdata.Tables(1).TableName = "DtData"
                lblRefno.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("appno"))
                lblScheme.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("scheme"))
                lblFund.Text = Convert.ToString(dsgetdata.Tables(1).Rows(0)("fund"))
            ElseIf dsgetdata.Tables.Count > 0 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Records a failed purchase through a stored procedure with an empty application number,
    ''' adding a fallback error table when nothing is returned. Exceptions are rethrown.
    ''' </summary>
    Function failureConfirmation()
        Try
            dsgetdata = New System.Data.DataSet()
            Dim cmddet As New SqlClient.SqlCommand
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            Dim connection As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim adpdet As New SqlClient.SqlDataAdapter("WB99_KMFS_AddPurFail", connection)

            adpdet.SelectCommand.CommandType = CommandType.StoredProcedure
            adpdet.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 20).Value = "0"
            adpdet.SelectCommand.Parameters.Add("@i_Appno", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_Bankrefno", SqlDbType.VarChar, 20).Value = TXT_Bankcode
            adpdet.SelectCommand.Parameters.Add("@i_Remark", SqlDbType.VarChar, 20).Value = txn_err_msg
            adpdet.SelectCommand.Parameters.Add("@i_Crdate", SqlDbType.DateTime).Value = crdate
            adpdet.SelectCommand.Parameters.Add("@i_MerchantID", SqlDbType.VarChar, 20).Value = TXT_merchantcode
            adpdet.SelectCommand.Parameters.Add("@i_CustomerID", SqlDbType.VarChar, 20).Value = TXT_customerName
            adpdet.SelectCommand.Parameters.Add("@i_TxnAmount", SqlDbType.VarChar, 20).Value = txn_amt
            adpdet.SelectCommand.Parameters.Add("@i_BankID", SqlDbType.VarChar, 20).Value = bankid
            adpdet.SelectCommand.Parameters.Add("@i_TxnType", SqlDbType.VarChar, 20).Value = "T"

            adpdet.SelectCommand.Parameters.Add("@i_CurrencyName", SqlDbType.VarChar, 20).Value = TXT_Currencycode
            adpdet.SelectCommand.Parameters.Add("@i_ItemCode", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SecurityType", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SecurityID", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SecurityPassword", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_SettlementType", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_ErrorStatus", SqlDbType.VarChar, 20).Value = ""
            adpdet.SelectCommand.Parameters.Add("@i_ErrorDescription", SqlDbType.VarChar, 20).Value = txn_msg

            adpdet.SelectCommand.CommandTimeout = 1000
            adpdet.Fill(dsgetdata)

            ' Same fallback as BilldeskTracking but without an EncryptionFlag column, so the
            ' "Dtinformation" table always exists after a successful call.
            If dsgetdata.Tables.Count > 0 Then
                dsgetdata.Tables(0).TableName = "Dtinformation"
                If dsgetdata.Tables.Count > 1 Then dsgetdata.Tables(1).TableName = "DtData"
            Else
                Dim Errtbl As New DataTable
                Errtbl.Columns.Add("Error_Code")
                Errtbl.Columns.Add("Error_Message")
                Dim rowdet As DataRow = Errtbl.NewRow
                rowdet.Item("Error_Code") = ""
                rowdet.Item("Error_Message") = txn_err_msg
                Errtbl.Rows.Add(rowdet)
                dsgetdata.Tables.Add(Errtbl)
                dsgetdata.Tables(0).TableName = "Dtinformation"
            End If

        Catch ex As Exception
            Throw
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Failure counterpart of Sendbilldeskstring_sucess, but it mails the still-encrypted
    ''' responseValue and rethrows errors instead of storing them in session.
    ''' </summary>
    Public Sub Sendbilldeskstring_fail(ByVal cfund As String)
        Try


            If Not TXT_Email = "" Then
                'Create the msg object to be sent
                Using msg As New System.Net.Mail.MailMessage
                    Using objMailConfig As New System.Net.Mail.SmtpClient
                    objMailConfig.Host = ConfigurationManager.AppSettings("Server").ToString()
                    objMailConfig.Credentials = New NetworkCredential(ConfigurationManager.AppSettings("smtpUserName").ToString(), ConfigurationManager.AppSettings("smtpPassword").ToString())
                    objMailConfig.Port = Convert.ToInt32(ConfigurationManager.AppSettings("smtpserverport").ToString())
                    objMailConfig.EnableSsl = True
                    msg.From = New System.Net.Mail.MailAddress(ConfigurationManager.AppSettings("frmEmailid").ToString())
                    msg.To.Add(TXT_Email)
                    msg.Subject = "Bill desk string-Failure"
                    Dim MailTextbody As Text.StringBuilder = New Text.StringBuilder
                    MailTextbody.Append(vbCrLf)
                    MailTextbody.Append("Billdesk Return string:" & vbTab & responseValue & vbCrLf)
                    msg.IsBodyHtml = True
                    msg.Body = MailTextbody.ToString()
                    objMailConfig.Send(msg)
                    End Using
                End Using
            Else
                ' Same daily log file as the success path, so both outcomes append to one file per
                ' day.
                Dim sFilePath As String = System.AppDomain.CurrentDomain.BaseDirectory + "\\LogFile\\Error" + Date.Now.ToString("ddMMMyyyy") + ".log"

                If Not System.IO.File.Exists(sFilePath) Then
                    Try
                        System.IO.File.Create(sFilePath).Dispose()
                    Catch ex As Exception
                        Trace.Warn("Error Creating Log File")
                    End Try

                    Dim fs As New System.IO.StreamWriter(sFilePath, True)
                    fs.WriteLine(Environment.NewLine & "Error occured while sending mail. Email doesn't exist." & Environment.NewLine & "Error Date & Time: " & DateTime.Now)
                    fs.Close()
                Else
                    Dim fs1 As System.IO.StreamWriter = System.IO.File.AppendText(sFilePath)
                    fs1.WriteLine(Environment.NewLine & "Error occured while sending mail. Email doesn't exist." & Environment.NewLine & "Error Date & Time: " & DateTime.Now)
                    fs1.WriteLine("MerchantCode: " & TXT_merchantcode & " MerchantReferenceNo: " & tpsl_bank_cd & " Fund: " & cfund)
                    fs1.Close()
                End If
            End If
        Catch ex As Exception
            Throw
        Finally
        End Try



    End Sub
    ''' <summary>
    ''' Reads pending purchase data for a reference number. The fund parameter always goes to the
    ''' procedure as "166"; only TrnxRefNo comes from the caller. Tables are named "Dtinformation"
    ''' and "DtData" by position.
    ''' </summary>
    Public Function fun_GetPurPending(ByVal Fund As String, ByVal TrnxRefNo As String) As DataSet

        Try


            Dim Views As New System.Data.DataSet()
            Dim adppur As SqlClient.SqlDataAdapter
            Dim cmdpur As New SqlClient.SqlCommand
            Dim connection As SqlConnection
            Dim encodedConnection As String = ConfigurationManager.AppSettings("KBOLT").ToString()

            connection = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))

            adppur = New SqlClient.SqlDataAdapter("Ktrack_GetPurPending", connection)
            adppur.SelectCommand.CommandType = CommandType.StoredProcedure
            adppur.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = "166"
            adppur.SelectCommand.Parameters.Add("@i_refno", SqlDbType.VarChar, 150).Value = TrnxRefNo
            adppur.SelectCommand.CommandTimeout = 1000
            adppur.Fill(Views)


            If Views.Tables.Count > 1 Then
                Views.Tables(0).TableName = "Dtinformation"
                Views.Tables(1).TableName = "DtData"

            ElseIf Views.Tables.Count > 0 Then
                Views.Tables(0).TableName = "Dtinformation"

            End If

            Return Views

        Catch ex As Exception
            Throw
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Checks a string of the form "base64value-base64mac" and returns the decoded value only when
    ''' its MACTripleDES, keyed by the MD5 of key, matches. Any failure, from bad base64 to a
    ''' mismatch, becomes ArgumentException("Invalid TamperProofString").
    ''' </summary>
    Public Function TamperProofStringDecode(ByVal value As String, ByVal key As String) As String

        Dim strIncomingValue As String = String.Empty
        Dim strIncomingValueHash As String = String.Empty
        ''create instance of
        ''MACTripleDES Object
        Dim mdHash As New MACTripleDES()

        ''create instance of crypto service provider
        ''for calculating hash value with MD5
        Dim chsp As New MD5CryptoServiceProvider()

        Dim strCalcValueHash As String = String.Empty

        ''convert key in bytes and calculate hash
        mdHash.Key = chsp.ComputeHash(Encoding.UTF8.GetBytes(key))

        '' split input string(which has format base64hash-base64value)
        '' into two parts. One is hash and another is original input value
        Try
            ' Splitting on "-" is unambiguous because the base64 alphabet has no "-"; a value
            ' without a dash makes index 1 raise, which the catch turns into the invalid-string
            ' error.
            strIncomingValue =
              Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(0)))
            strIncomingValueHash =
              Encoding.UTF8.GetString(Convert.FromBase64String(value.Split("-")(1)))

            '' after decoding base64 part from string, calculate
            '' ingoing part hash and match with incoming hash
            strCalcValueHash =
              Encoding.UTF8.GetString(mdHash.ComputeHash(Encoding.UTF8.GetBytes(strIncomingValue)))

            ' Both sides are compared as UTF-8 decodings of raw bytes, so the stored MAC must have
            ' been encoded the same way when the string was signed.
            If (strIncomingValueHash <> strCalcValueHash) Then
                ''if hash do not match then throw invalid exception
                Throw New ArgumentException("Hash value does not match")
            End If
        Catch ex As Exception
            Throw New ArgumentException("Invalid TamperProofString")
        End Try

        ''if hash value matches then take original input value
        Return strIncomingValue
    End Function
    ''' <summary>
    ''' Scans every key=value pair and keeps the values for five known keys, matched
    ''' case-insensitively after trimming; other keys are ignored, and a repeated key keeps its last
    ''' value. A pair with no "=" raises IndexOutOfRangeException.
    ''' </summary>
    Sub GetPGRespnseData(ByVal parameters As String())
        For x As Integer = 0 To parameters.Length - 1
            Dim values As String() = parameters(x).ToString.Split("=")
            If Convert.ToString(values(0)).ToUpper().Trim() = "TXN_STATUS" Then
                strPG_TxnStatus = Convert.ToString(values(1))

            ElseIf Convert.ToString(values(0)).ToUpper().Trim() = "CLNT_TXN_REF" Then
                strPG_ClintTxnRefNo = Convert.ToString(values(1))

            ElseIf Convert.ToString(values(0)).ToUpper().Trim() = "TPSL_BANK_CD" Then
                strPG_TPSLTxnBankCode = Convert.ToString(values(1))
            ElseIf Convert.ToString(values(0)).ToUpper().Trim() = "TPSL_TXN_ID" Then
                strPG_TPSLTxnID = Convert.ToString(values(1))
            ElseIf Convert.ToString(values(0)).ToUpper().Trim() = "TXN_AMT" Then
                strPG_TxnAmount = Convert.ToString(values(1))

            End If

        Next

    End Sub

End Class
