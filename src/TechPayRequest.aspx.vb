' Builds a payment request when the submit button is clicked, sends it through the integration
' kit's RequestURL.SendRequest, and on success sends the browser to the returned string by writing
' a form that submits itself. A reply starting with "ERROR" counts as a failure and is shown in
' lblResponse. The exception is "ERROR073", which triggers one retry that passes the text typed
' into TXT_MerchantTxnRefNo as the third argument. On success the merchant code, key and IV are
' put into session state before the redirect, and Page_Load does nothing.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DotNetIntegrationKit

Public Class TechPayRequest
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Every request field is a fixed local, and only the retry path reads input from the page.
    ''' </summary>
    Protected Sub BTN_Submit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Submit.Click
        Try
            Dim Tpsluserlogin As String = "30112018190914"
            Dim TPSLSecondUchaflgCode As String = "FIRST"
            Dim txtIsKey As String = "YOUR_ENCRYPTION_KEY"
            Dim txtIsIv As String = "YOUR_ENCRYPTION_IV"
            Dim txtMerchantCode As String = "YOUR_MERCHANT_CODE"
            Dim requestType As String = "T"
            Dim txtItc As String = ""
            Dim txtAmount As String = "1.00"
            Dim txtCurrencycode As String = "INR"
            ' The return URL is the "proceedurl" app setting with "ResponsePage.aspx" appended
            ' directly, so the setting needs a trailing slash: a value ending in "/app/" gives
            ' "/app/ResponsePage.aspx".
            Dim txtReturnURL As String = System.Configuration.ConfigurationManager.AppSettings("proceedurl") & "ResponsePage.aspx"
            Dim txtTPSLTXNID As String = ""
            Dim ReferenceNo As String = "30112018190914"
            Dim TxtEchoField As String = ""
            Dim txtShoppingcartdetails As String = "Test_1.00_0.0"
            Dim txtTxnDate As String = "30-11-2018"
            Dim txtEmail As String = "customer@mail.example"
            Dim txtmobileNo As String = "9000000000"
            Dim txtBankcode As String = ""
            Dim txtcustomerName As String = "testcustomer"
            Dim txtOptionalField1 As String
            Dim txtOptionalField2 As String
            Dim SendRequestReqString As String = ""
            lblResponse.Text = ""
            lblError.Text = ""
            Dim rsa As New DotNetIntegrationKit.RequestURL
            ' Only request type "T" calls the kit. For any other type SendRequestReqString stays
            ' empty, and the final branch then shows "Transaction Fail ERROR:".
            If (requestType.ToUpper() = "T") Then
                SendRequestReqString = rsa.SendRequest(requestType, txtMerchantCode, Tpsluserlogin, txtItc, txtAmount, txtCurrencycode, ReferenceNo, txtReturnURL, txtTPSLTXNID, TxtEchoField, txtShoppingcartdetails, txtTxnDate, txtEmail, txtmobileNo, txtBankcode, txtcustomerName, txtOptionalField1, txtOptionalField2, txtIsKey, txtIsIv)
            End If
            ' Upper-casing makes the prefix and code checks case-insensitive, while the reply's
            ' original casing is kept for display and for the redirect.
            Dim responseMessage As String = SendRequestReqString.ToUpper()
            Dim isVerifyFlag As Boolean = False
            If (responseMessage.StartsWith("ERROR") = True) Then
                If (responseMessage = "ERROR073") Then
                    isVerifyFlag = False
                    lblError.Text = Nothing
                    SendRequestReqString = rsa.SendRequest(requestType, txtMerchantCode, TXT_MerchantTxnRefNo.Text, txtItc, txtAmount, txtCurrencycode, ReferenceNo, txtReturnURL, txtTPSLTXNID, TxtEchoField, txtShoppingcartdetails, txtTxnDate, txtEmail, txtmobileNo, txtBankcode, txtcustomerName, txtOptionalField1, txtOptionalField2, txtIsKey, txtIsIv)
                    responseMessage = SendRequestReqString.ToUpper()
                    ' The retry happens only once. An error of any code on the second call is
                    ' displayed, and isVerifyFlag stays False.
                    If (responseMessage.StartsWith("ERROR") = True) Then
                        lblResponse.Text = SendRequestReqString
                    Else
                        isVerifyFlag = True
                    End If
                Else
                    lblResponse.Text = SendRequestReqString
                End If
            Else
                ' Any reply that does not start with "ERROR" is used as the redirect target.
                isVerifyFlag = True
            End If
            If (requestType.Trim() = "T") Then
                If (isVerifyFlag = True) Then
                    ' These values are stored before the redirect so a page served later in the
                    ' same session can read them.
                    Session("Merchant_Code") = txtMerchantCode
                    Session("IsKey") = txtIsKey
                    Session("IsIv") = txtIsIv
                    ' The reply becomes the form's action, and the script below submits the form
                    ' as soon as it loads, posting the browser to that address.
                    HttpContext.Current.Response.Write("<form name='form1' id='form1' action='" + SendRequestReqString + "' method='post'> ")
                    HttpContext.Current.Response.Write("<script type='text/javascript' language='javascript' >document.getElementById('form1').submit();")
                    HttpContext.Current.Response.Write("</script>")
                    HttpContext.Current.Response.Write("<script language='javascript' >")
                    HttpContext.Current.Response.Write("</script>")
                    HttpContext.Current.Response.Write("</form> ")
                End If
            Else
                If (SendRequestReqString = "") Then
                    lblResponse.Text = "Transaction Fail ERROR:"
                Else
                    lblResponse.Text = SendRequestReqString
                End If
            End If
        Catch ex As Exception
            ' Rethrows the exception unchanged, keeping its original stack trace, so the catch
            ' adds no handling of its own.
            Throw
        End Try
    End Sub
End Class
