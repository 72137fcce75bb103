Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>P01-P03: the e-NACH pages, from the mandate link through the e-mandate gateway stand-in to the response pages.</summary>
Public Class EnachPageTests

    ''' <summary>
    ''' Builds a page URL with one query parameter, holding the reference number after
    ''' EncodingDecoding.Encode. Uri.EscapeDataString then percent-escapes it so any reserved
    ''' characters in the encoded form reach the page intact.
    ''' </summary>
    Private Shared Function Link(ByVal page As String, ByVal key As String, ByVal ihno As String) As String
        Return page & "?" & key & "=" & Uri.EscapeDataString(CStr(New EncodingDecoding().Encode(ihno)))
    End Function

    Private Shared Function RequestMsg(ByVal p As PageClient) As String
        ' Takes the first input tag that carries id="msg" and returns its value attribute,
        ' HTML-decoded. The tests read the pipe-separated request that the page hands on to the
        ' gateway from this field.
        Return WebUtility.HtmlDecode(PageClient.Attribute(Regex.Match(p.Html, "<input[^>]*id=""msg""[^>]*>").Value, "value"))
    End Function

    ''' <summary>Does what the page's sebi() does (posts the form to the gateway named in it) and answers the
    ''' gateway's page, whose form posts the response back; success only when asked for.</summary>
    Private Shared Function ToGateway(ByVal p As PageClient, Optional ByVal success As Boolean = False) As String
        ' The gateway address comes from the page script's "action = '...'" assignment. Group 1
        ' stops at the first single quote, and the address is empty when the script is absent.
        Dim gateway As String = Regex.Match(p.Html, "action = '([^']+)'").Groups(1).Value
        ' The next=success GET is sent before the post. Without it the tests see a declined
        ' registration (the trust mandate in P02) or a 0399 answer (P03).
        If success Then Call New WebClient().DownloadString(gateway & "?next=success")
        ' Regex.Replace rewrites the action of every form tag to the gateway and keeps the `<form
        ' ... action="` prefix through ${1}. The browser's script would otherwise do this, so
        ' without it the form would post back to its own page.
        p.Html = Regex.Replace(p.Html, "(<form[^>]*action="")[^""]*", "${1}" & gateway)
        ' Returns the gateway's answer page, whose form targets a response page. Callers then
        ' PostBack once more to deliver that answer there.
        Return p.PostBack()
    End Function

    <Fact>
    Public Sub P01_CommonMandateGoesFromTheLinkThroughTheGatewayToItsUmrnAndMails()
        ' Mails are counted first, so Skip(before) later looks only at mails caused by this test.
        Dim before As Integer = MailReceived().Length
        Dim p As New PageClient()
        p.Open(Link("ShowEnachdata_Common.aspx", "qparam", "9001"))
        Assert.Contains("value=""XXXXXXX0111""", p.Html)
        ' Raising the confirm-account box's own postback with a number that differs from the
        ' stored one must bring up the validity alert.
        p.PostBack("__EVENTTARGET", "Txtcnfbankacno", "Txtcnfbankacno", "33004400112")
        Assert.Contains("alert('Please Enter valid Account Number')", p.Html)
        ' __EVENTTARGET is cleared so this is no longer the textbox event. The request below shows
        ' the start as 20270101, so an end of 31/12/2027 falls one day short of a year and Confirm
        ' must refuse it.
        p.PostBack("__EVENTTARGET", "", "Txtcnfbankacno", "33004400111", "txtenddate", "31/12/2027", "btnConfirm", "Confirm")
        p.PostBack("btnConfirm", "Confirm")
        Assert.Contains("alert('Gap between start date and end date should be minimum one year')", p.Html)

        ' Reopening the link drops the form state left by the failed attempts.
        p.Open(Link("ShowEnachdata_Common.aspx", "qparam", "9001"))
        p.PostBack("Txtcnfbankacno", "33004400111", "Txtconfirmamount", "12000", "btnConfirm", "Confirm")
        Assert.StartsWith(PageClient.SiteUrl & "ConfirmenachShowdata.aspx", p.Url)
        Assert.Contains("<span id=""lblamt"">12000</span>", p.Html)
        p.PostBack("btnConfirm", "Confirm")
        Assert.StartsWith(PageClient.SiteUrl & "EnachRed_Common.aspx", p.Url)
        ' The account, account type, 10000.00 maximum and dates as yyyyMMdd are colon-separated
        ' inside one pipe field. The 12000 typed on the first page appears as its own field with
        ' two decimals.
        Assert.Contains("|9001|33004400111:SB:10000.00:Max:20270101:20301231:ADHO:NA:9001:Ravi Kumar:", RequestMsg(p))
        Assert.Contains("|12000.00|", RequestMsg(p))

        ToGateway(p, True)
        p.PostBack()
        ' The UMRN is read from the enach_mandates table so that the page and both mails can be
        ' compared with the value actually stored.
        Dim umrn As String = StandInRows("SELECT en_umrn FROM enach_mandates WHERE en_ihno = 9001").Rows(0)(0).ToString()
        Assert.StartsWith("VNTA", umrn)
        Assert.Contains("<span id=""lblumrn"">" & umrn & "</span>", p.Html)
        ' The indexes assume the investor mail comes before the distributor mail.
        Dim mails As String() = MailReceived().Skip(before).Select(AddressOf MailText).ToArray()
        Assert.Contains("To: ravi.kumar@example.com", mails(0))
        Assert.Contains("To: care@kaveriwealth.example", mails(1))
        Assert.All(mails, Sub(m) Assert.Contains("UMRN No</td><td>" & umrn, m))
        p.PostBack("btnback", "Back")
        Assert.Equal(PageClient.SiteUrl & "?back=KW99", p.Url)

        ' Once a UMRN is stored the link no longer opens the form. An unknown reference number
        ' (100) likewise gives a page without the Confirm button.
        p.Open(Link("ShowEnachdata_Common.aspx", "qparam", "9001"))
        Assert.Contains("This link has expired", p.Html)
        Assert.DoesNotContain("txtname", p.Html)
        Assert.DoesNotContain("btnConfirm", New PageClient().Open(Link("ShowEnachdata_Common.aspx", "qparam", "100")))
    End Sub

    <Fact>
    Public Sub P02_CustomFundAndTrustMandatesReachTheirResponsePages()
        Dim before As Integer = MailReceived().Length
        Dim p As New PageClient()
        p.Open(Link("ShowEnachData.aspx", "qparam", "9002"))
        ' Every option value is HTML-decoded. Each joins bank name, code, account number and IFSC
        ' with pipes, and the posted value must match one of them exactly.
        Dim banks = Regex.Matches(p.Html, "<option[^>]*value=""([^""]*)""").Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToArray()
        Assert.Equal({"Indus Coast Bank|ICBK|501100220033|ICBK0000123", "Deccan Rural Bank|DRBK|33004400111|DRBK0000456"}, banks)
        ' Choosing the second bank through the list's own postback fills in its account and leaves
        ' fields disabled until chkValue is ticked. The bank choice is posted again each time
        ' because each postback carries the whole form.
        p.PostBack("__EVENTTARGET", "ddlBankNames", "ddlBankNames", banks(1))
        Assert.Contains("value=""33004400111""", p.Html)
        Assert.Contains("disabled=""disabled""", p.Html)
        p.PostBack("__EVENTTARGET", "chkValue", "chkValue", "on", "ddlBankNames", banks(1))
        Assert.DoesNotContain("disabled=""disabled""", p.Html)
        ' Dates typed as dd/MM/yyyy reach the request as 20270201 and 20310131.
        p.PostBack("__EVENTTARGET", "", "ddlBankNames", banks(1), "txtstdt", "01/02/2027", "txtenddate", "31/01/2031", "btnConfirm", "Confirm")
        Assert.StartsWith(PageClient.SiteUrl & "EnachRegd_Customfund.aspx", p.Url)
        Assert.StartsWith("ELVONEXB|9002|33004400111:SB:25000.00:Max:20270201:20310131:", RequestMsg(p))

        ' The successful gateway answer is kept so it can be replayed later to a second response
        ' page.
        Dim registered As String = ToGateway(p, True)
        p.PostBack()
        Assert.Matches("9002\(UMRN NO : VNTA\d+\)", p.Html)
        ' Single() insists this registration sent exactly one mail.
        Dim mail As String = MailText(MailReceived().Skip(before).Single())
        Assert.Contains("From: care@elvonex.example", mail)
        Assert.Contains("To: ravi.kumar@example.com", mail)
        p.PostBack("btnback", "Back")
        Assert.Equal(PageClient.SiteUrl & "?back=custom", p.Url)
        ' The same gateway answer, retargeted at EnachResponse_new.aspx, must also be accepted and
        ' show the success block with the UMRN.
        p.Html = registered.Replace("EnachResponse_Customfund.aspx", "EnachResponse_new.aspx")
        p.PostBack()
        Assert.Matches("<div id=""divSucess"" style=""display:true;"">.*9002\(UMRN NO : VNTA", p.Html)

        p.Open(Link("ShowEnachData_New.aspx", "qparam", "9003"))
        p.PostBack("ddlBankNames", "Indus Coast Bank|ICBK|501100220033|ICBK0000123", "txtstdt", "01/03/2027", "txtenddate", "28/02/2029", "btnConfirm", "Confirm")
        Assert.StartsWith("ELVONEXB|9003|501100220033:SB:5000.00:Max:20270301:20290228:", RequestMsg(p))
        ' Opening the trust registration page directly with refno yields a request under the
        ' TRUSTMFB prefix for the same mandate.
        p.Open(Link("EnachRegd_Trust.aspx", "refno", "9003"))
        Assert.StartsWith("TRUSTMFB|9003|", RequestMsg(p))
        ' Without the success priming the gateway declines. The response page shows the bank's
        ' reason and no UMRN is stored.
        ToGateway(p)
        p.PostBack()
        Assert.Contains("<span id=""lblRefNo"">9003</span> failed: <span id=""lblError"">Mandate registration declined by the bank</span>", p.Html)
        Assert.True(IsDBNull(StandInRows("SELECT en_umrn FROM enach_mandates WHERE en_ihno = 9003").Rows(0)(0)))
        ' An answer that reads registered but does not bear the gateway's checksum registers nothing.
        Dim forged As String = "TRUSTMFB|9003" & String.Concat(Enumerable.Repeat("|NA", 12)) & "|0300|VNTAFORGED" & String.Concat(Enumerable.Repeat("|NA", 8)) & "|Mandate registered|NA"
        For Each page In {"EnachResponse_Trust.aspx", "EnachResponse1.aspx", "EnachResponse_Customfund.aspx", "EnachResponseKBOLTtoAMC_common.aspx", "EnachResponse_new.aspx"}
            ' The page HTML is swapped for a one-field form, so PostBack sends only msg to each
            ' response page in turn.
            p.Html = "<form action=""" & page & """><input type=""hidden"" name=""msg"" value=""" & forged & """ /></form>"
            Assert.Contains("<div id=""divFailure"" style=""display:true;"">", p.PostBack())
        Next
        ' After all five forged posts the UMRN column must still be null.
        Assert.True(IsDBNull(StandInRows("SELECT en_umrn FROM enach_mandates WHERE en_ihno = 9003").Rows(0)(0)))
        p.Open(Link("EnachRegd_Trust.aspx", "refno", "9003"))
        ' A genuine successful answer for the trust mandate, redirected to EnachResponse1.aspx,
        ' does register it.
        p.Html = ToGateway(p, True).Replace("EnachResponse_Trust.aspx", "EnachResponse1.aspx")
        p.PostBack()
        Assert.Matches("9003\(UMRN NO : VNTA\d+\)", p.Html)
        ' before + 1 skips the single mail from the earlier registration; the investor mail comes
        ' first, the distributor mail second.
        Dim mails As String() = MailReceived().Skip(before + 1).Select(AddressOf MailText).ToArray()
        Assert.Contains("To: ravi.kumar@example.com", mails(0))
        Assert.Contains("To: desk@sunrise-invest.example", mails(1))
    End Sub

    <Fact>
    Public Sub P03_TestRequestComesBackThroughTheGateway()
        Dim p As New PageClient()
        p.Open("enach.aspx")
        ' The reference is the second pipe-separated field of the request message.
        Dim ref As String = RequestMsg(p).Split("|"c)(1)
        ToGateway(p)
        p.PostBack()
        Assert.Equal(PageClient.SiteUrl & "enachresponse.aspx", p.Url)
        ' With no success priming, the answer echoes the merchant field and the reference and
        ' carries 0399.
        Assert.StartsWith("YOUR_MERCHANT_ID|" & ref & "|", p.Html)
        Assert.Contains("|0399|", p.Html)
    End Sub

End Class
