Imports Xunit

''' <summary>J35–J42: STP/SWP, trigger STP, confirmation and payment, re-initiation, scheduled
''' transactions, pre-checks, exit load, transact without login.</summary>
Public Class TransactTests

    ''' <summary>
    ''' Prepends the Admin() credential pairs to the name/value pairs, so each test passes only the
    ''' operation's own fields.
    ''' </summary>
    Private Shared Function Ask(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat(namesAndValues).ToArray())
    End Function

    ''' <summary>SaveSTP's fields: Ravi's liquid fund into the equity fund, by distributor ARN-12345.</summary>
    Private Shared Function Stp(ByVal amount As String) As String()
        ' The array alternates names and values in a fixed order. The second-folio STP test
        ' overwrites values by position, so inserting or removing a pair here shifts every index
        ' it uses.
        Return {"Fund", "117", "Acno", "1170001001", "Scheme", "LF", "Plan", "DR", "i_option", "GR", "TargetSchPln", "", "Distributor", "ARN-12345",
                "Subbroker", "", "Euin", "E123456", "Euinvalid", "Y", "ToScheme", "EQ", "Toplan", "DR", "Tooption", "GR", "DividendOption", "",
                "Freq", "Monthly", "Trdate", "2026-12-14", "Stdt", "2027-01-05", "Enddt", "2027-12-05", "NoofTransfer", "12", "Amount", amount,
                "Branch", "", "Trtype", "STP", "Entby", "ARN-12345", "Ihno", "", "Refno", "", "Batchno", "", "Remarks", "", "Barcode", "", "Errno", "",
                "Sipcategory", "", "Subarncode", "", "Stpday", "5", "Stpoption", "", "InvDistFlag", "A", "Customfund", ""}
    End Function

    <Fact>
    Public Sub StpAndSwpAreRegisteredShownAndMailedToTheDistributor()
        ' Everything mailed from here on is counted, and mails are compared by position in the
        ' order they were sent.
        Dim before As Integer = MailReceived().Length
        Dim stpSaved = Ask("SaveSTP", Stp("1000"))
        Assert.Equal("0", Cell(stpSaved, "Dtinformation", "Error_Code"))
        ' The refno from DtData is used both to read the confirmation back and to find this STP's
        ' mail to the distributor.
        Dim refno As String = Cell(stpSaved, "DtData", "refno")
        Dim shown = Ask("ShowSTPSWPConfirmation", "Fund", "117", "Refno", refno)
        ' The confirmation shows the amount that was saved and the description of the target
        ' scheme.
        Assert.Equal("1000", Cell(shown, "Table1", "Amount"))
        Assert.Equal("Taltevia Equity Fund - Direct Growth", Cell(shown, "Table1", "tscheme_desc"))

        ' One SWP field set serves both the web and the app operations. The web call appends
        ' Scheduleddt and CustomFund to it.
        Dim swp As String() = {"Fund", "117", "Scheme", "EQ", "Plan", "DR", "Optn", "GR", "Acno", "1170001001", "Withdrawaltype", "Fixed", "Freq", "Monthly",
                               "Trdate", "2026-12-14", "Stdt", "2027-01-10", "Enddt", "2027-12-10", "Noofwithdrawals", "12", "Amount", "2000", "Branch", "",
                               "Trtype", "SWP", "Entby", "ARN-12345", "Ihno", "", "Refno", "", "Batchno", "", "Remarks", "", "Errno", "", "InvDistFlag", "A"}
        Dim swpWeb = Ask("SWPDetailsSave_WEB", swp.Concat({"Scheduleddt", "2027-01-10", "CustomFund", ""}).ToArray())
        ' A SWP saved through the web operation comes back as Scheduled.
        Assert.Equal("Scheduled", Cell(swpWeb, "Table1", "Status"))
        ' Meena's tax saver into the equity fund, by her distributor through the Taltevia channel (M).
        Dim meena As String() = Stp("1500")
        ' The indices are value slots in Stp's array: 3 is the folio, 5 the scheme, 7 the plan, 13
        ' the distributor, 17 the EUIN and 67 the InvDistFlag, which changes from A to M.
        meena(3) = "1170001002" : meena(5) = "TS" : meena(7) = "RG" : meena(13) = "ARN-67890" : meena(17) = "E678901" : meena(67) = "M"
        ' Take(68) drops the trailing Customfund pair at slots 68 and 69, so the web operation's
        ' own Scheduleddt and CustomFund pair go in its place.
        Dim stpWeb = Ask("SaveSTPconfirmationWeb", meena.Take(68).Concat({"Scheduleddt", "", "CustomFund", "117"}).ToArray())
        ' An STP made on the M flag waits for confirmation instead of being scheduled.
        Assert.Equal("Awaiting confirmation", Cell(stpWeb, "DtData", "Status"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        ' Exactly six mails are expected. The first four go to the first folio's distributor desk:
        ' mails(0) carries the STP refno and mails(3) the web SWP's refno. Then mails(4) goes to
        ' the second investor and mails(5) to her distributor.
        Assert.Equal(6, mails.Length)
        Assert.All(mails.Take(4), Sub(m) Assert.Contains("To: desk@sunrise-invest.example", m))
        Assert.Contains("_1170001001_" & refno, mails(0))
        Assert.Contains("_1170001001_" & Cell(swpWeb, "Table1", "refno"), mails(3))
        Assert.Contains("To: meena.iyer@example.com", mails(4))
        Assert.Contains("To: care@kaveriwealth.example", mails(5))
        Assert.Contains("Taltevia_PrepareMailPurchaseDistributor_117_1170001002_" & Cell(stpWeb, "DtData", "refno"), mails(5))

        Dim swpApp = Ask("SWPDetailsSave", swp)
        Assert.Equal("SWP registered", Cell(swpApp, "Table", "Error_Message"))
        ' The app SWP sends no mail, so the total stays at before + 6.
        Assert.Equal(before + 6, MailReceived().Length)
        Dim noAmount = Ask("SaveSTP", Stp(""))
        ' An empty amount is refused with a message, not a numeric code check.
        Assert.Equal("Enter the STP amount", Cell(noAmount, "Dtinformation", "Error_Message"))
    End Sub

    <Fact>
    Public Sub TriggerStpListsTargetSchemesAndSavesTheFallLevels()
        ' Lists target schemes for a Debt source with ftype T: two rows, the first of them EQ.
        Dim targets = Ask("MyTriggertoschemes", "fund", "117", "assetclass", "Debt", "ftype", "T")
        Assert.Equal(2, DirectCast(targets("DtData"), ArrayList).Count)
        Assert.Equal("EQ", Cell(targets, "DtData", "Scheme"))
        ' Levels 1 and 2 carry a percent and an amount. The loop below adds empty pairs for levels
        ' 3 to 10, so all ten level pairs are sent.
        Dim fields As New List(Of String)({"fund", "117", "fscheme", "LF", "fplan", "DR", "foption", "GR", "facno", "1170001001", "tscheme", "EQ", "tplan", "DR",
                                           "toption", "GR", "tacno", "1170001001", "indextype", "NIFTY50", "entby", "ravi.kumar", "applrecdt", "2026-12-14", "rcpno", "", "trgihno", "",
                                           "indxfallper1", "5%", "indxfallamt1", "10000", "indxfallper2", "10%", "indxfallamt2", "20000"})
        For i As Integer = 3 To 10
            fields.AddRange({"indxfallper" & i, "", "indxfallamt" & i, ""})
        Next
        fields.AddRange({"Effromdt", "2027-01-01", "Eftodt", "2027-12-31", "autostptype", "", "agent", "ARN-12345", "euin", "", "subbroker", "",
                         "arnsubBrokerCode", "", "branch", "", "barcode", "", "slno", "", "NumofTimes", "", "CancelReason", "", "imagepath", "", "Trtype", "TSTP"})
        Dim saved = Ask("SaveMyTriggerSTPDetails", fields.ToArray())
        ' Only the filled levels are echoed back, each as "percent: amount" and joined by a comma.
        Assert.Equal("5%: 10000, 10%: 20000", Cell(saved, "DtData", "Levels"))
        ' Finds the value slot of the first fall percent. Blanking it and then setting it to 0%
        ' both give the same message, so a zero percent counts as no level.
        Dim first As Integer = fields.IndexOf("5%")
        fields(first) = ""
        Dim noLevel = Ask("SaveMyTriggerSTPDetails", fields.ToArray())
        Assert.Equal("Enter the first index-fall level", Cell(noLevel, "Dtinformation", "Error_Message"))
        fields(first) = "0%"
        Assert.Equal("Enter the first index-fall level", Cell(Ask("SaveMyTriggerSTPDetails", fields.ToArray()), "Dtinformation", "Error_Message"))
    End Sub

    <Fact>
    Public Sub PaymentDetailsConfirmThePurchaseWhichStaysUnpaidAndIsMailed()
        Dim shown = Ask("ShowpurchaseconfirmationData", "Fund", "117", "Trtype", "P", "Refno", "PUR5001", "ModuleName", "")
        ' The confirmation of an existing purchase shows its amount. An unknown refno is answered
        ' with 1.
        Assert.Equal("10000", Cell(shown, "DtData", "i_UntAmtValue"))
        Assert.Equal("1", Cell(Ask("ShowpurchaseconfirmationData", "Fund", "117", "Trtype", "P", "Refno", "PUR9999", "ModuleName", ""), "Dtinformation", "Error_Code"))

        Dim before As Integer = MailReceived().Length
        ' NEFT details with a UTR and the investor's bank account and IFSC, sent against the same
        ' purchase refno.
        Dim paid = Ask("SaveDTRWeb", "Fund", "117", "Trtype", "P", "Refno", "PUR5001", "PaymentType", "NEFT", "Bankid", "ICBK", "OrderId", "", "customfund", "",
                       "ModuleName", "", "umrn", "", "neft_utrno", "UTR20261214001", "neft_amt", "10000", "neft_date", "14/12/2026", "neft_bnkname_sch", "Indus Coast Bank",
                       "neft_invaccno", "501100220033", "neft_invifsc", "ICBK0000123", "neft_bnkname", "Indus Coast Bank")
        ' After the payment details are saved the purchase stays pending, and the answer echoes
        ' the UTR.
        Assert.Equal("Payment pending", Cell(paid, "DtData", "Status"))
        Assert.Equal("UTR20261214001", Cell(paid, "DtData", "UTR"))
        ' Reading the confirmation again shows that the NEFT payment type was recorded.
        Assert.Equal("NEFT", Cell(Ask("ShowpurchaseconfirmationData", "Fund", "117", "Trtype", "P", "Refno", "PUR5001", "ModuleName", ""), "DtData", "Paymenttype"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.NotEmpty(mails)
        ' The first new mail carries the folio number followed by this purchase's refno.
        Assert.Contains("_1170001001_" & Cell(paid, "DtData", "refno"), mails(0))

        Dim scheduled = Ask("ShowTrxnConfirmationData", "TrType", "ISIP", "RefNo", "SCH6001", "PaymentType", "UPI", "BankId", "ICBK", "Upi_OrderId", "ORD-991", "UserId", "ravi.kumar", "Fund", "117")
        ' The UPI order id passed in for the scheduled ISIP comes back in the answer.
        Assert.Equal("ORD-991", Cell(scheduled, "DtData", "UpiOrderId"))
        ' The same refno asked for by another user, with no bank or order id, is answered with 1.
        Assert.Equal("1", Cell(Ask("ShowTrxnConfirmationData", "TrType", "ISIP", "RefNo", "SCH6001", "PaymentType", "UPI", "BankId", "", "Upi_OrderId", "", "UserId", "meena.iyer", "Fund", "117"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub ReinitiatedTransactionIsMailedToInvestorAndDistributor()
        Dim shown = Ask("ShowpurchaseconfirmationData_reinitiate", "Fund", "117", "Ihno", "2", "Customfund", "117")
        ' Ihno 2 resolves to purchase PUR5002.
        Assert.Equal("PUR5002", Cell(shown, "DtData", "refno"))
        Dim before As Integer = MailReceived().Length
        ' With Invdistflag M the re-initiation mails the investor first and then the distributor,
        ' exactly two mails.
        Dim again = Ask("Ktrack_ReinitiateTransaction", "Fund", "117", "Trtype", "P", "Ihno", "2", "Invdistflag", "M", "Customfund", "117")
        Assert.Equal("Re-initiated", Cell(again, "Table1", "Status"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Equal(2, mails.Length)
        Assert.Contains("To: meena.iyer@example.com", mails(0))
        Assert.Contains("To: care@kaveriwealth.example", mails(1))
        ' Exactly one SMS log row must exist for the investor's mobile, transaction type P, folio
        ' and TrNo 2.
        Assert.Equal(1, StandInRows("SELECT * FROM sms_log WHERE MobileNo = '9876500002' AND TrType = 'P' AND Folio = '1170001002' AND TrNo = '2'").Rows.Count)
        ' Ihno 1 cannot be re-initiated, and that answer is in Table rather than Table1.
        Assert.Equal("1", Cell(Ask("Ktrack_ReinitiateTransaction", "Fund", "117", "Trtype", "P", "Ihno", "1", "Invdistflag", "M", "Customfund", "117"), "Table", "Error_Code"))
    End Sub

    <Fact>
    Public Sub ScheduledTransactionsAreListedAndModified()
        ' rows is a lambda, so every call queries the list again. That lets the check after the
        ' update see the new values.
        Dim rows = Function() DirectCast(Ask("Ktrack_ScheduledTransactions", "UserId", "ravi.kumar")("DtData"), ArrayList).Cast(Of Dictionary(Of String, Object)).ToList()
        Dim stp = rows().Single(Function(r) CStr(r("refno")) = "SCH6002")
        Assert.Contains(rows(), Function(r) CStr(r("refno")) = "SCH6001")
        ' change(7) is the Amount value slot, overwritten further down to test the minimum.
        Dim change As String() = {"UserId", "ravi.kumar", "Fund", "117", "Ihno", stp("IHNO").ToString(), "Amount", "1500", "PayMode", "", "Frequency", "Monthly", "CycleDay", "20",
                                  "Inst_Paymode", "", "STPSWP_type", "STP", "SipSrtDt", "2027-01-20", "SipEnddt", "2027-12-20", "NoOfInstallments", "12"}
        Assert.Equal("0", Cell(Ask("Ktrack_UpdateScheduledTransactions", change), "Dtinformation", "Error_Code"))
        stp = rows().Single(Function(r) CStr(r("refno")) = "SCH6002")
        Assert.Equal("1500", stp("Amount").ToString())
        ' The ScheduleDate shown follows the SipSrtDt that was sent.
        Assert.Equal("2027-01-20", stp("ScheduleDate"))
        ' 500 is below the scheme's minimum of 1000 and is refused with that minimum quoted.
        change(7) = "500"
        Assert.Equal("The minimum amount is 1000", Cell(Ask("Ktrack_UpdateScheduledTransactions", change), "Dtinformation", "Error_Message"))
        ' A user with no scheduled transactions gets a message rather than an empty list.
        Assert.Equal("No scheduled transactions", Cell(Ask("Ktrack_ScheduledTransactions", "UserId", "nobody"), "Dtinformation", "Error_Message"))
    End Sub

    <Fact>
    Public Sub PreChecksApplyTheSchemeMinimumsLimitsAndFolioBank()
        Dim purchase = Ask("CheckTransactionValidation", "Fund", "117", "Scheme", "EQ", "Amount", "5000", "Ihno", "", "TrType", "NEW", "SipSrtDt", "", "SipEndDt", "", "SipFlg", "N")
        ' A 5000 lump-sum purchase passes the check.
        Assert.Equal("Valid transaction", Cell(purchase, "Dtinformation", "Error_Message"))
        Dim sip = Ask("CheckTransactionValidation", "Fund", "117", "Scheme", "EQ", "Amount", "400", "Ihno", "", "TrType", "SIP", "SipSrtDt", "2027-01-05", "SipEndDt", "2028-01-05", "SipFlg", "Y")
        ' A 400 SIP is refused because the SIP minimum is 500.
        Assert.Equal("The minimum amount is 500", Cell(sip, "Dtinformation", "Error_Message"))
        Dim within = Ask("ktrack_taltevia_EB_amt_validation", "pan", "ABCPK1234F", "amt", "20000")
        ' The per-PAN amount check answers the remaining Balance after the amount asked for. A
        ' 40000 request is answered with 1.
        Assert.Equal("35500", Cell(within, "DtData", "Balance"))
        Assert.Equal("1", Cell(Ask("ktrack_taltevia_EB_amt_validation", "pan", "ABCPK1234F", "amt", "40000"), "Dtinformation", "Error_Code"))
        Dim stpMin = Ask("Ktrack_GetMinAmt", "Fund", "117", "Scheme", "EQ", "Trtype", "STP", "Frequency", "Monthly", "Amount", "500", "noofinstallments", "12")
        ' A monthly STP of 500 is refused because its minimum is 1000.
        Assert.Equal("The minimum amount is 1000", Cell(stpMin, "Dtinformation", "Error_Message"))
        Dim bank = Ask("GetRedemptionBankDeatils", "Fund", "117", "Acno", "1170001001", "Trtype", "R")
        ' The redemption bank is read from the folio. An empty folio gets "Invalid folio" in
        ' Table.
        Assert.Equal("ICBK0000123", Cell(bank, "Table1", "IFSC"))
        Assert.Equal("Invalid folio", Cell(Ask("GetRedemptionBankDeatils", "Fund", "117", "Acno", "", "Trtype", "R"), "Table", "Error_Message"))
        Dim guide = Ask("GetRedGuideLoad", "text", "REDEMPTION")
        ' The redemption guide holds two rows.
        Assert.Equal(2, DirectCast(guide("DtData"), ArrayList).Count)
    End Sub

    <Fact>
    Public Sub ExitLoadFallsOnUnitsHeldLessThanTheLoadPeriod()
        ' Of 150 units redeemed on 1 July 2027, the 100.245 bought on 15 June 2026 are free; 49.755 pay 1%.
        Dim calc = Ask("exitloadcalc", "fund", "117", "scheme", "EQ", "plan", "DR", "acno", "1170001001", "units", "150", "Amount", "0", "trdt", "01/07/2027", "ttrtype", "R")
        ' 150 − 100.245 = 49.755 units are charged.
        Assert.Equal("49.755", Cell(calc, "Dtdata", "LoadUnits"))
        Assert.Equal("26.11", Cell(calc, "Dtdata", "LoadAmount"))
        ' The fund-level calculator takes an ISO date and an empty amount, and gives the same
        ' load.
        Dim fundLevel = Ask("ExitLoadCalculator_FundLevel", "Fund", "117", "Scheme", "EQ", "Plan", "DR", "Acno", "1170001001", "Units", "150", "Amount", "", "Trdt", "2027-07-01", "Trtype", "R")
        Assert.Equal("26.11", Cell(fundLevel, "Dtdata", "LoadAmount"))
        ' 150.5 − 100.245 = 50.255, so a fractional excess is charged in full.
        Dim fraction = Ask("ExitLoadCalculator_FundLevel", "Fund", "117", "Scheme", "EQ", "Plan", "DR", "Acno", "1170001001", "Units", "150.5", "Amount", "", "Trdt", "2027-07-01", "Trtype", "R")
        Assert.Equal("50.255", Cell(fraction, "Dtdata", "LoadUnits"))
        ' The second folio, asked for one unit, is answered with 1.
        Assert.Equal("1", Cell(Ask("ExitLoadCalculator_FundLevel", "Fund", "117", "Scheme", "EQ", "Plan", "DR", "Acno", "1170001002", "Units", "1", "Amount", "", "Trdt", "2027-07-01", "Trtype", "R"), "Dtinformation", "Error_Code"))
        ' The same request with Amount empty instead of "0" is answered with 100.
        Assert.Equal("100", Cell(Ask("exitloadcalc", "fund", "117", "scheme", "EQ", "plan", "DR", "acno", "1170001001", "units", "150", "Amount", "", "trdt", "01/07/2027", "ttrtype", "R"), "Dtinformation", "Error_Code"))
        Dim caption = Ask("GetLoadCaptionMaster", "Fund", "117", "Scheme", "EQ", "Plan", "DR")
        ' The caption states the load rule, and the caption table holds two rows.
        Assert.Equal("Exit load 1% if redeemed within 365 days of allotment", Cell(caption, "DtData", "Caption"))
        Assert.Equal(2, DirectCast(caption("DtData"), ArrayList).Count)
    End Sub

    <Fact>
    Public Sub InvestorWithoutLoginIsFoundByPanAndConfirmsAUpiPurchase()
        Dim kotm = Ask("CheckPANKotm", "Fund", "117", "PAN", "ABCPK1234F", "acno", "1170001001")
        ' Looking up a PAN against its own folio gives two Table1 rows. A PAN not on the folio is
        ' answered with 1 in Table.
        Assert.Equal(2, DirectCast(kotm("Table1"), ArrayList).Count)
        Assert.Equal("1", Cell(Ask("CheckPANKotm", "Fund", "117", "PAN", "ABCPI5678K", "acno", "1170001001"), "Table", "Error_Code"))
        ' With acno empty, the folio is found from the PAN alone.
        Dim aotm = Ask("CheckPANAotm", "Fund", "117", "PAN", "ABCPK1234F", "uid", "", "customfund", "", "acno", "")
        Assert.Equal("1170001001", Cell(aotm, "Table1", "Acno"))
        Dim info = Ask("GetuserinfoNonlogin", "Fund", "120", "PAN", "ABCPK1234F", "uid", "", "customfund", "", "Acno", "1200002002")
        ' The investor's name is also found for a folio in the other fund.
        Assert.Equal("Ravi Kumar", Cell(info, "Table1", "InvName"))

        Dim confirmed = Ask("AddPurConfirmKOTM", "Fund", "117", "Appno", "KOTM7001", "BankRefno", "BR778812", "UpiOrderid", "UPI-55012")
        ' Confirms a UPI purchase. The mobile's status list then shows it first, followed by an
        ' earlier purchase still awaiting payment.
        Assert.Equal("Payment initiated", Cell(confirmed, "Table1", "Status"))
        Dim status = Ask("KOTMSTATUSByMobile", "Fund", "117", "Mobile", "9876500001")
        Assert.Equal({"Payment initiated", "Awaiting payment"}, DirectCast(status("DtData"), ArrayList).Cast(Of Dictionary(Of String, Object)).Select(Function(r) CStr(r("Status"))).ToArray())
        ' Sending the same confirmation a second time is answered with 1.
        Assert.Equal("1", Cell(Ask("AddPurConfirmKOTM", "Fund", "117", "Appno", "KOTM7001", "BankRefno", "BR778812", "UpiOrderid", "UPI-55012"), "Table", "Error_Code"))
    End Sub

End Class
