''' <summary>
''' The TechProcess payment of the purchase that ReqPurchOMGS saved and kept in Session("dsgetdata"):
''' the payment kit makes the gateway request for it (its transaction number, amount, bank and
''' contact), and the investor is sent to the gateway, which answers on mobilePaymentConfirmation.aspx.
''' </summary>
Public Class mobilePurchaseConfirmation_Tech
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim purchase As DataRow = CType(Session("dsgetdata"), DataSet).Tables("DtData").Rows(0)
        Dim bank As String() = (purchase("BANKID").ToString() & "~~").Split("~"c)
        Dim returnUrl As String = ConfigurationManager.AppSettings("proceedurl") & "mobilePaymentConfirmation.aspx"
        Dim amount As String = purchase("sip_amt").ToString()
        Session("Merchant_Code") = "YOUR_MERCHANT_CODE"
        Session("IsKey") = "YOUR_ENCRYPTION_KEY"
        Session("IsIv") = "YOUR_ENCRYPTION_IV"
        Dim request As String = New DotNetIntegrationKit.RequestURL().SendRequest("T", Session("Merchant_Code"), purchase("ID").ToString(), purchase("i_Fname").ToString(), amount, "INR",
                                    bank(2), returnUrl, returnUrl, Convert.ToString(Session("TrnxRefNo")), "FIRST_" & amount & "_0.0", Format(Now, "dd-MM-yyyy"),
                                    purchase("Email").ToString(), purchase("Mobile").ToString(), bank(0), purchase("i_Fname").ToString(), purchase("i_Fund").ToString(), bank(2),
                                    Session("IsKey"), Session("IsIv"))
        If request.ToUpper().StartsWith("ERROR") Then
            Response.Write("Transaction Fail " & HttpUtility.HtmlEncode(request))
        Else
            Response.Write("<form name='s1_2' id='s1_2' action='" & HttpUtility.HtmlAttributeEncode(request) & "' method='post'></form>" &
                           "<script type='text/javascript'>document.getElementById('s1_2').submit();</script>")
        End If
    End Sub
End Class
