Imports System.Configuration
Imports System
Imports System.Web.UI
Imports System.IO
Imports DotNetIntegrationKit
Imports System.Web

Public Class ResponsePage
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents LBL_DisplayResult As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblResponseDecrypted As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblValidate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblXMLResponse As Global.System.Web.UI.WebControls.Label

    Private strHEX As String
    Private strPGActualReponseWithChecksum As String
    Private strPGActualReponseEncrypted As String
    Private strPGActualReponseDecrypted As String
    Private strPGresponseChecksum As String
    Private strPGTxnStatusCode As String
    Private strPGChecksum() As String
    Private strPGTxnString() As String
    Private isDecryptable As Boolean = False
    ''' <summary>
    ''' GetPGRespnseData fills these fields from the decrypted reply. They start empty, so a key
    ''' that is missing from the reply leaves its field as String.Empty.
    ''' </summary>
    Private strPG_TxnStatus As String = String.Empty
    Private strPG_ClintTxnRefNo As String = String.Empty
    Private strPG_TPSLTxnBankCode As String = String.Empty
    Private strPG_TPSLTxnID As String = String.Empty
    Private strPG_TxnAmount As String = String.Empty
    Private strPG_TxnDateTime As String = String.Empty
    Private strPG_TxnDate As String = String.Empty
    Private strPG_TxnTime As String = String.Empty
    Private strPGResponse As String
    Private strSplitDecryptedResponse() As String
    Private strArrPG_TxnDateTime() As String
    Private splittedValue() As String
    Private finalSplittedValue() As String
    ''' <summary>
    ''' A new GUID is made for each page instance, so every request writes to its own
    ''' Response_&lt;guid&gt;.txt file.
    ''' </summary>
    Private kt_isno As String = System.Guid.NewGuid().ToString()
    Private txn_msg, txn_err_msg, clnt_txn_ref, clnt_rqst_meta, tpsl_txn_time, tpsl_rfnd_id, bal_amt, rqst_token, txn_status, tpsl_bank_cd, tpsl_txn_id As String
    Private txn_amt As Double

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Request("msg") searches the query string, the form, cookies and server variables.
        ' Convert.ToString turns a missing value into "", so the empty check below covers the case
        ' where no message was sent.
        strPGResponse = Convert.ToString(Request("msg"))
        ' The raw message and the time are saved to session before decryption, so they are kept
        ' even when decryption fails.
        Session("responseValue") = strPGResponse
        Session("SubmissionDate") = DateTime.Now
        If strPGResponse = "" Then
        Else

            LBL_DisplayResult.Text = "Response :: " + HttpUtility.HtmlEncode(strPGResponse)
            Dim objURL As New RequestURL()
            Dim DecResponse As String = Nothing
            ' When session holds a property file, the key file path comes from appSettings
            ' "FilePath". Otherwise the key and IV stored in session are used.
            If Not String.IsNullOrEmpty(Convert.ToString(Session("PropertyFile"))) Then
                Dim KeyFilePath As String = ConfigurationManager.AppSettings("FilePath")
                Dim KeyFile() As String = KeyFilePath.Split("\")
                Dim CustId As String = Convert.ToString(Session("Merchant_Code"))
                DecResponse = objURL.VerifyPGResponse(strPGResponse, KeyFilePath)
            Else
                Dim IsKey As String = Convert.ToString(Session("IsKey"))
                Dim IsIV As String = Convert.ToString(Session("IsIv"))
                DecResponse = objURL.VerifyPGResponse(strPGResponse, IsKey, IsIV)
            End If

            lblResponseDecrypted.Text = DecResponse
            Session("outputValues") = lblResponseDecrypted.Text
            ' A decryption failure comes back as a string beginning with "ERROR", not as an
            ' exception.
            If DecResponse.StartsWith("ERROR") Then
                lblValidate.Text = DecResponse
            Else
                ' The decrypted text is a list of key=value pairs separated by "|".
                strSplitDecryptedResponse = DecResponse.Split("|")
                GetPGRespnseData(strSplitDecryptedResponse)

                ' Only codes 0300 and 0200 count as success. For any other code, the text after
                ' "=" in the third pair is shown as the error, so "a|b|txn_err_msg=X" displays
                ' "X".
                If strPG_TxnStatus = "0300" Then
                    lblValidate.Text = "Transaction Success " + strPGTxnStatusCode
                ElseIf strPG_TxnStatus = "0200" Then
                    lblValidate.Text = "Transaction Success " + strPGTxnStatusCode
                Else
                    strPGTxnString = strSplitDecryptedResponse(2).Split("=")
                    lblValidate.Text = "Transaction Fail ERROR:" + strPGTxnString(1)
                End If
            End If
        End If
        ' This exits when no message was sent or decryption failed, so the positional parsing
        ' below only runs on a decrypted reply.
        If lblResponseDecrypted.Text = "" OrElse lblResponseDecrypted.Text.StartsWith("ERROR") Then
            Exit Sub
        End If
        splittedValue = lblResponseDecrypted.Text.Split("|")
        For Each words As String In splittedValue
            finalSplittedValue = words.Split("=")
        Next

        ' Fields are read by position, so the reply must contain at least 12 pairs in this fixed
        ' order, or an IndexOutOfRangeException is thrown. Split("=")(1) keeps only the text
        ' between the first and second "=", so a value that contains "=" is cut short.
        txn_status = splittedValue(0).Split("=")(1).ToString()
        txn_msg = splittedValue(1).Split("=")(1)
        txn_err_msg = splittedValue(2).Split("=")(1)
        clnt_txn_ref = splittedValue(3).Split("=")(1)
        tpsl_bank_cd = splittedValue(4).Split("=")(1).ToString()
        tpsl_txn_id = splittedValue(5).Split("=")(1).ToString()
        ' The string is converted implicitly to Double, so "100.50" becomes 100.5, while a
        ' non-numeric amount raises InvalidCastException.
        txn_amt = Convert.ToString(splittedValue(6).Split("=")(1))
        clnt_rqst_meta = splittedValue(7).Split("=")(1)
        tpsl_txn_time = splittedValue(8).Split("=")(1)
        tpsl_rfnd_id = splittedValue(9).Split("=")(1)
        bal_amt = splittedValue(10).Split("=")(1).ToString()
        rqst_token = splittedValue(11).Split("=")(1)

        Dim strVal = "txn_status=" + txn_status.ToString() + Environment.NewLine + "txn_msg=" + txn_msg + Environment.NewLine + "txn_err_msg=" + txn_err_msg + Environment.NewLine + "clnt_txn_ref=" + clnt_txn_ref + Environment.NewLine + "tpsl_bank_cd=" + tpsl_bank_cd.ToString() + Environment.NewLine + "tpsl_txn_id=" + tpsl_txn_id.ToString() + Environment.NewLine + "txn_amt=" + txn_amt.ToString() + Environment.NewLine + "clnt_rqst_meta=" + clnt_rqst_meta + Environment.NewLine + "tpsl_txn_time=" + tpsl_txn_time + Environment.NewLine + "tpsl_rfnd_id=" + tpsl_rfnd_id + Environment.NewLine + "bal_amt=" + bal_amt + Environment.NewLine + "rqst_token=" + rqst_token + Environment.NewLine + Environment.NewLine + lblValidate.Text
        Dim strFinal As String
        strFinal = "Response :: " & strPGResponse & Environment.NewLine & Environment.NewLine & strVal
        ' MapPath resolves the app's Response folder. That folder must already exist, because
        ' WriteAllText does not create it and would throw DirectoryNotFoundException.
        File.WriteAllText(IO.Path.Combine(System.Web.Hosting.HostingEnvironment.MapPath("~/Response/"), "Response_" + kt_isno + ".txt"), strFinal)
        ' The raw message is URL-encoded again for the next page. Redirect with its default
        ' endResponse ends this request here.
        HttpContext.Current.Response.Redirect("mobilePaymentConfirmation.aspx?msg=" & HttpUtility.UrlEncode(strPGResponse))

    End Sub

    ''' <summary>
    ''' Matching ignores case and surrounding spaces on the key. Only five keys are recognised, and
    ''' a repeated key overwrites the earlier value. A recognised key with no "=" makes arr(1)
    ''' throw.
    ''' </summary>
    Public Sub GetPGRespnseData(ByVal parameters As String())
        Dim index As Int32
        Dim arr As String()
        For index = 0 To parameters.Length - 1
            arr = parameters(index).ToString().Split("=")

            If Convert.ToString(arr(0)).ToUpper().Trim() = "TXN_STATUS" Then
                strPG_TxnStatus = Convert.ToString(arr(1))
            ElseIf Convert.ToString(arr(0)).ToUpper().Trim() = "CLNT_TXN_REF" Then
                strPG_ClintTxnRefNo = Convert.ToString(arr(1))
            ElseIf Convert.ToString(arr(0)).ToUpper().Trim() = "TPSL_BANK_CD" Then
                strPG_TPSLTxnBankCode = Convert.ToString(arr(1))
            ElseIf Convert.ToString(arr(0)).ToUpper().Trim() = "TPSL_TXN_ID" Then
                strPG_TPSLTxnID = Convert.ToString(arr(1))
            ElseIf Convert.ToString(arr(0)).ToUpper().Trim() = "TXN_AMT" Then
                strPG_TxnAmount = Convert.ToString(arr(1))
            End If
        Next
    End Sub

End Class
