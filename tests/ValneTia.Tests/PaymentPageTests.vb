Imports Xunit

''' <summary>P04–P05: the purchase payment pages, through the payment kit and the gateway stand-in
''' (which answers unpaid unless told beforehand that the next answer is paid).</summary>
Public Class PaymentPageTests

    ''' <summary>
    ''' The value is encoded first and then escaped, so it can sit in a page's query string.
    ''' </summary>
    Private Shared Function Encoded(ByVal text As String) As String
        Return Uri.EscapeDataString(CStr(New EncodingDecoding().Encode(text)))
    End Function

    ''' <summary>
    ''' Reads the first row's Status for the RefNo, and throws if no pending row has that RefNo.
    ''' </summary>
    Private Shared Function PurchaseStatus(ByVal refno As String) As String
        Return CStr(StandInRows("SELECT Status FROM pending_txns WHERE RefNo = '" & refno & "'").Rows(0)(0))
    End Function

    <Fact>
    Public Sub PurchaseLinkGoesThroughTheGatewayAndIsPaidOnlyWhenTheGatewaySaysSo()
        ' The link J27/J37 build for Lakshmi's purchase PUR5166 in fund 166 (paid through the kit).
        Dim link As String = "MobilePurchaseConfirmation1.aspx?Mob=" & Encoded("P") & "&qparam=" & Encoded("PUR5166")
        Dim p As New PageClient()
        p.Open(link)
        ' The opened page already holds the gateway request with the merchant fields. Its amount
        ' of 5000 comes from the pending purchase.
        Assert.Contains("PaymentGateway.ashx?requestType=T&merchantCode=YOUR_MERCHANT_CODE&merchantTxnRefNo=", p.Html)
        Assert.Contains("&amount=5000&", p.Html)
        p.PostBack()                            ' the page's self-posting form, to the gateway
        p.PostBack()                            ' the gateway's answer, to the return page
        ' PageClient follows redirects, so Url is the final confirmation page reached after the
        ' gateway's answer.
        Assert.EndsWith("/mobilePaymentConfirmation.aspx", p.Url)
        Assert.Contains("Payment not received", p.Html)
        Assert.Contains("<div id=""divFailure"" style=""display:;"">", p.Html)
        Assert.Contains("<div id=""divSucess"" style=""display:none"">", p.Html)
        ' An unpaid answer leaves the purchase pending and writes a "Fail" row as the latest
        ' payment_log entry.
        Assert.Equal("Payment pending", PurchaseStatus("PUR5166"))
        Assert.Equal("Fail", CStr(StandInRows("SELECT Kind FROM payment_log ORDER BY Slno DESC LIMIT 1").Rows(0)(0)))
        ' The gateway's whole answer is logged, up to its last field.
        Assert.Matches("\|rqst_token=[0-9a-f]{32}$", CStr(StandInRows("SELECT Text FROM payment_log WHERE Kind = 'Response' ORDER BY Slno DESC LIMIT 1").Rows(0)(0)))
        ' The page's BillDesk-style "msg" (its Pay button posts it), answered on mobilePaymentConfirmation_new.aspx.
        Dim msg As String = PageClient.Attribute(Text.RegularExpressions.Regex.Match(p.Open(link), "<input name=""msg""[^>]*>").Value, "value")
        ' The msg value is pipe-separated and begins with the fund's merchant prefix.
        Assert.StartsWith("PRAVELOMF|GFDRGR", msg)
        ' The msg is sent straight to the gateway by GET, and the PostBack below follows the
        ' gateway's answer form to the _new confirmation page.
        p.Open("http://127.0.0.1:8081/PaymentGateway.ashx?msg=" & Uri.EscapeDataString(msg))
        p.PostBack()
        Assert.EndsWith("/mobilePaymentConfirmation_new.aspx", p.Url)
        Assert.Contains("<div id=""divFailure"" style=""display:;"">", p.Html)

        Using client As New Net.WebClient()
            ' This tells the gateway to make its next answer a paid one, which is why the full
            ' flow is run again right after.
            client.DownloadString("http://127.0.0.1:8081/PaymentGateway.ashx?next=paid")
        End Using
        p.Open(link) : p.PostBack() : p.PostBack()
        Assert.Contains("<div id=""divSucess"" style=""display:;"">", p.Html)
        ' The Ihno assigned to the purchase is read from the table and must appear on the success
        ' page with the scheme and fund.
        Dim ihno As String = CStr(StandInRows("SELECT Ihno FROM pending_txns WHERE RefNo = 'PUR5166'").Rows(0)(0))
        Assert.Contains("<span id=""lblRefno"">" & ihno & "</span>, <span id=""lblScheme"">Pravelo Growth Fund - Direct Growth</span>, <span id=""lblFund"">Pravelo Mutual Fund</span>", p.Html)
        Assert.Equal("Paid", PurchaseStatus("PUR5166"))
        ' The status is set back to pending so this test and the others that expect PUR5166
        ' pending can run again.
        StandInRows("UPDATE pending_txns SET Status = 'Payment pending' WHERE RefNo = 'PUR5166'")
    End Sub

    <Fact>
    Public Sub KitPagesSaveThePurchaseAndAnswerThroughTheResponsePage()
        Dim p As New PageClient()
        ' Confirming on this page saves a new pending purchase. The newest row by Ihno for the
        ' folio is the one just saved.
        p.Open("ReqPurchOMGS.aspx?Mob=P&qparam=" & Encoded("PUR5166"))
        p.PostBack("btnConfirmpay", "Confirm")
        Assert.EndsWith("/mobilePurchaseConfirmation_Tech.aspx", p.Url)
        Dim saved As DataRow = StandInRows("SELECT Fund, Scheme, Status, BankId, Amount FROM pending_txns WHERE Acno = '1660003001' ORDER BY Ihno DESC LIMIT 1").Rows(0)
        ' ItemArray follows the column order of the SELECT: fund, scheme, status, bank id, amount.
        Assert.Equal({"166", "GF", "Payment pending", "501100330044", "5000"}, saved.ItemArray.Select(Function(v) CStr(v)).ToArray())
        ' The Tech page sends the kept purchase through the kit to the gateway, which answers on the confirmation page.
        Assert.Contains("PaymentGateway.ashx?requestType=T&amp;merchantCode=YOUR_MERCHANT_CODE&amp;merchantTxnRefNo=", p.Html)
        ' The first PostBack sends the kit form to the gateway, and the second carries its unpaid
        ' answer back.
        p.PostBack()
        p.PostBack()
        Assert.Contains("<div id=""divFailure"" style=""display:;"">", p.Html)
        Using client As New Net.WebClient()
            client.DownloadString("http://127.0.0.1:8081/PaymentGateway.ashx?next=paid")
        End Using
        ' The same PageClient keeps the session cookie, so reopening the Tech page picks up the
        ' kept purchase for the paid run.
        p.Open("mobilePurchaseConfirmation_Tech.aspx") : p.PostBack() : p.PostBack()
        Assert.Contains("<div id=""divSucess"" style=""display:;"">", p.Html)
        Assert.Equal("Paid", PurchaseStatus("PUR5166"))
        ' Pending status is restored for later runs and other tests.
        StandInRows("UPDATE pending_txns SET Status = 'Payment pending' WHERE RefNo = 'PUR5166'")

        For Each page As String In {"RequestPage.aspx", "TechPayRequest.aspx"}
            p.Open(page)
            ' The kit's request type is keyed as a lower-case "t". Three postbacks go request,
            ' then gateway, then response page.
            p.PostBack("BTN_Submit", "Submit", "TXT_requesttype", "t")  ' the kit's request (its type keyed in lower case), posted to the gateway
            p.PostBack()
            p.PostBack()                        ' the answer, through ResponsePage on to mobilePaymentConfirmation
            ' The failed status reaches mobilePaymentConfirmation in the query string, with "="
            ' escaped as %3d.
            Assert.Contains("/mobilePaymentConfirmation.aspx?msg=txn_status%3d0399", p.Url)
            Assert.Contains("Payment not received", p.Html)
        Next

        p.Open("RequestPage_Script.aspx")
        p.PostBack("Button1", "Token")
        ' A token of 40 hex characters is placed in the hidden hdnToken field.
        Assert.Matches("name=""hdnToken"" value=""[0-9a-f]{40}""", p.Html)
        Assert.Contains("id=""frmPurchase""", p.Open("Sample.aspx"))
        Assert.Contains("id=""form1""", p.Open("FinproPaymentConfirm.aspx"))
    End Sub

    <Fact>
    Public Sub AnAnswerTheGatewayDidNotGiveIsShownAndRecordedAsFailed()
        Dim p As New PageClient()
        p.Open("MobilePurchaseConfirmation1.aspx?Mob=" & Encoded("P") & "&qparam=" & Encoded("PUR5166"))
        p.PostBack()                            ' to the gateway, which answers unpaid
        ' The answer changed by hand to a paid one, and posted to the kit's response page.
        p.Html = p.Html.Replace("txn_status=0399", "txn_status=0300").Replace("txn_msg=failure", "txn_msg=success").Replace("mobilePaymentConfirmation.aspx", "ResponsePage.aspx")
        ' PostBack parses the Html property, so the edited status fields and the changed form
        ' action are what get posted.
        p.PostBack()
        ' The posted success code is passed on to the confirmation page, but the page still shows
        ' failure and the purchase stays pending.
        Assert.Contains("/mobilePaymentConfirmation.aspx?msg=txn_status%3d0300", p.Url)
        Assert.Contains("<div id=""divFailure"" style=""display:;"">", p.Html)
        Assert.Equal("Payment pending", PurchaseStatus("PUR5166"))
        Assert.Equal("Fail", CStr(StandInRows("SELECT Kind FROM payment_log ORDER BY Slno DESC LIMIT 1").Rows(0)(0)))
        ' A fresh PageClient has no session, and opening the confirmation page with no answer also
        ' shows failure.
        Assert.Contains("<div id=""divFailure"" style=""display:;"">", New PageClient().Open("mobilePaymentConfirmation.aspx"))
    End Sub

    <Fact>
    Public Sub ADebitCardPurchaseOfFund117IsConfirmedInItsOwnFundOnlyWhenPaid()
        ' A distributor's purchase that the investor confirms for debit-card payment (the BillDesk route).
        Dim saved = CallService("SavePurchaseDetails_Taltevia", Admin().Concat({"i_fund", "117", "i_scheme", "LF", "i_plan", "DR", "i_option", "GR", "i_appno", "BD7001", "i_trtype", "P", "i_amount", "3133", "i_macno", "1170001001",
            "i_fname", "Ravi", "i_lname", "Kumar", "i_email", "ravi.kumar@example.com", "i_mobileno", "9876500001", "i_disitributorid", "ARN-12345", "i_EUINno", "E123456", "i_entby", "sunrise.admin", "i_pangno", "ABCPK1234F", "Invdistflag", "M", "CustomFund", "117"}).ToArray())
        ' The service assigns the purchase an ihno, which keys the payment_log and pending_txns
        ' checks below.
        Dim ihno As String = Cell(saved, "DtData", "ihno")
        ' This records the investor's choice of debit-card payment for the saved purchase. BankId
        ' joins three parts with "~".
        CallService("ShowTrxnConfirmationData", Admin().Concat({"TrType", "P", "RefNo", "BD7001", "PaymentType", "DCB", "BankId", "ICBK~DC~501100220033", "Upi_OrderId", "", "UserId", "ravi.kumar", "Fund", "117"}).ToArray())
        ' Each call starts a new session, reads the msg from the new confirmation page,
        ' HTML-decodes it, sends it to the gateway and follows the answer.
        Dim pay = Function() As String
                      Dim p As New PageClient()
                      Dim msg As String = PageClient.Attribute(Text.RegularExpressions.Regex.Match(p.Open("mobilePurchaseConfirmation_new.aspx?Mob=" & Encoded("P") & "&qparam=" & Encoded("BD7001")), "<input name=""msg""[^>]*>").Value, "value")
                      p.Open("http://127.0.0.1:8081/PaymentGateway.ashx?msg=" & Uri.EscapeDataString(Net.WebUtility.HtmlDecode(msg)))
                      Return p.PostBack()
                  End Function
        Assert.Contains("<div id=""divFailure"" style=""display:;"">", pay())
        ' The unpaid attempt is logged as Kind "Fail" with Status "Failed" against this ihno.
        Assert.Equal("Failed", CStr(StandInRows("SELECT Status FROM payment_log WHERE Kind = 'Fail' AND RefNo = '" & ihno & "'").Rows(0)(0)))

        Using client As New Net.WebClient()
            client.DownloadString("http://127.0.0.1:8081/PaymentGateway.ashx?next=paid")
        End Using
        ' After the paid switch, the success line shows the RefNo, scheme and fund of fund 117.
        Assert.Contains("<span id=""lblRefno"">BD7001</span>, <span id=""lblScheme"">Taltevia Liquid Fund - Direct Growth</span>, <span id=""lblFund"">Taltevia Asset Mutual Fund</span></div>", pay())
        Assert.Equal("Paid", CStr(StandInRows("SELECT Status FROM pending_txns WHERE Ihno = " & ihno).Rows(0)(0)))
        ' The confirmed payment is logged with the same 3133 amount that was saved.
        Assert.Equal("3133", CStr(StandInRows("SELECT Amount FROM payment_log WHERE Kind = 'Confirm' AND Ihno = '" & ihno & "'").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub AnEmptyRequestTypeSendsNoRequestAndSaysSo()
        Dim p As New PageClient()
        p.Open("RequestPage.aspx")
        ' An empty request type stops the kit page before it builds any gateway request; it shows
        ' an error instead.
        p.PostBack("TXT_requesttype", "", "BTN_Submit", "Submit")
        Assert.Contains("Transaction Fail ERROR:", p.Html)
        Assert.DoesNotContain("PaymentGateway.ashx", p.Html)
    End Sub
End Class
