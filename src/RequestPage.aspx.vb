' Sends a payment request through RequestURL from DotNetIntegrationKit and, when the reply is not
' an error, sends the browser on to the URL it returns. Page_Load pre-fills the reference number,
' customer ID and date. BTN_Submit_Click sends the request and retries once on ERROR073. On
' success it stores merchant values in session and writes a form that posts itself to the returned
' URL. Otherwise it shows the reply in lblResponse.
Imports DotNetIntegrationKit


Public Class RequestPage_1
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents lblResponse As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCheckSum As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXT_requesttype As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_merchantcode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_MerchantTxnRefNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_ITC As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_Amount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_Currencycode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_uniqueCustomerID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_returnURL As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_StoSreturnURL As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_TPSLTXNID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_Shoppingcartdetails As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_TxnDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_Email As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_mobileNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_Bankcode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TXT_customerName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trProprty As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_propertyPath As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Tr1 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_CardHolderName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Tr2 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_CardNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Tr3 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_ExpiryMonth As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Tr4 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_ExpiryYear As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Tr5 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_CVV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trCardId As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_CardID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trMMID As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_MMID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trRegisteredMobileNumber As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_RegisteredMobileNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trOTP As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_OTP As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trKey As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_IsKey As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trIv As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_IsIv As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents trAccountNo As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents TXT_AccountNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label
    Protected WithEvents BTN_Submit As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' There is no IsPostBack check, so these fields are rewritten on every load, postbacks
    ''' included, and whatever the user typed into them is replaced.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With String + Integer, VB turns the timestamp into a number and adds 1, so
        ' "14112018101530" becomes 14112018101531. A day below 10 loses its leading zero:
        ' "01122018111417" becomes 1122018111418.
        TXT_MerchantTxnRefNo.Text = Date.Now.ToString("ddMMyyyyHHmmss") + 1
        TXT_uniqueCustomerID.Text = Date.Now.ToString("ddMMyyyyHHmmss") + 1

        TXT_TxnDate.Text = Date.Now.ToString("dd-MM-yyyy")

    End Sub

    ''' <summary>
    ''' The reply from SendRequest either starts with "ERROR" or is used as the address to post to.
    ''' flag records which of these cases applies once the optional retry is done.
    ''' </summary>
    Protected Sub BTN_Submit_Click(sender As Object, e As EventArgs)
        Try

            Dim msg As String = ""
            ' Both labels are cleared first so that text from an earlier postback does not stay on
            ' screen next to the new result.
            lblResponse.Text = ""
            lblError.Text = ""

            ' The same RequestURL instance is used again for the ERROR073 retry below.
            Dim URL As New RequestURL()

            ' Here the type is upper-cased but not trimmed, so " T" sends no request. Every
            ' argument except the type is a literal; none of the other text boxes is read for this
            ' call.
            If (TXT_requesttype.Text.ToUpper() = "T") Then

                msg = URL.SendRequest("T", "YOUR_MERCHANT_CODE", "1122018111418", "testuser", "1.00", "INR", "1122018111418", System.Configuration.ConfigurationManager.AppSettings("proceedurl") & "ResponsePage.aspx", "", "", "FIRST_1.00_0.0", "01-12-2018", "testuser@mail.example", "9000000000", "", "democustomer", "", "", "YOUR_ENCRYPTION_KEY", "YOUR_ENCRYPTION_IV")

            End If

            ' The copy is upper-cased only for the prefix checks. msg keeps its original case for
            ' display and for the form action.
            Dim str As String = msg.ToUpper()
            ' If no request was sent, msg is "". That does not start with "ERROR", so flag becomes
            ' True.
            Dim flag As Boolean = False
            If str.StartsWith("ERROR") Then

                ' On ERROR073 the request is sent once more with the fourth argument empty, and
                ' the second reply is checked as the first.
                If (str = "ERROR073") Then
                    flag = False
                    lblError.Text = Nothing
                    ' The retry also replaces the configured "proceedurl" return address with a
                    ' fixed localhost address.
                    msg = URL.SendRequest("T", "YOUR_MERCHANT_CODE", "1122018111418", "", "1.00", "INR", "1122018111418", "http://localhost:13778/ResponsePage.aspx", "", "", "FIRST_1.00_0.0", "01-12-2018", "testuser@mail.example", "9000000000", "", "democustomer", "", "", "YOUR_ENCRYPTION_KEY", "YOUR_ENCRYPTION_IV")
                    str = msg.ToUpper()
                    If str.StartsWith("ERROR") Then
                        lblResponse.Text = msg
                    Else
                        flag = True
                    End If

                Else
                    lblResponse.Text = msg

                End If


            Else
                flag = True

            End If

            ' Trimmed and case-insensitive, as for the request above.
            If TXT_requesttype.Text.Trim().ToUpper() = "T" Then

                ' This is reached only when flag is True, meaning the first reply or the retried
                ' reply was not an error.
                If flag Then


                    ' These values are kept in session so later requests in the same session can
                    ' read them after the browser leaves this page.
                    Session("Merchant_Code") = TXT_merchantcode.Text
                    Session("IsKey") = "YOUR_ENCRYPTION_KEY"
                    Session("IsIv") = "YOUR_ENCRYPTION_IV"

                    ' Response.Write output comes before the page's rendered markup. The browser
                    ' builds this field-less form, and the script right after it submits the form
                    ' at once, so the POST goes to msg.
                    System.Web.HttpContext.Current.Response.Write("<form name='s1_2' id='s1_2' action='" & msg & "' method='post'> ")
                    System.Web.HttpContext.Current.Response.Write("<script type='text/javascript' language='javascript' >document.getElementById('s1_2').submit();")
                    System.Web.HttpContext.Current.Response.Write("</script>")
                    System.Web.HttpContext.Current.Response.Write("<script language='javascript' >")
                    System.Web.HttpContext.Current.Response.Write("</script>")
                    System.Web.HttpContext.Current.Response.Write("</form> ")

                End If
            Else


                ' In this branch no request was sent, so msg is still "" and the fixed failure
                ' text is shown.
                If msg = "" Then
                    lblResponse.Text = "Transaction Fail ERROR:"
                Else
                    lblResponse.Text = msg
                End If

            End If
        Catch ex As Exception
            ' A bare Throw passes the exception on with its original stack trace. The caller's
            ' error handling therefore sees exactly what happened inside SendRequest or
            ' Response.Write.
            Throw
        End Try
    End Sub

End Class
