Imports Xunit

''' <summary>J11-J17: folio links and look-ups, portfolio, transactions, dividends, NAVs, NAV alerts.</summary>
Public Class FolioTests

    ''' <summary>
    ''' Puts the pairs from Admin() ahead of the caller's name/value pairs before calling the
    ''' service.
    ''' </summary>
    Private Shared Function Ask(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat(namesAndValues).ToArray())
    End Function

    ''' <summary>
    ''' Reads the named table as an ArrayList of row dictionaries and returns that field of every
    ''' row as text. A missing table or column throws KeyNotFoundException.
    ''' </summary>
    Private Shared Function Column(ByVal answer As Dictionary(Of String, Object), ByVal table As String, ByVal name As String) As String()
        Return CType(answer(table), ArrayList).Cast(Of Dictionary(Of String, Object)).Select(Function(r) r(name).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub FolioIsUnlinkedAndLinkedAgainWithTheOtp()
        ' The folio is unlinked first, so the later association has something to restore.
        Assert.Equal("0", Cell(Ask("DeAssociateFolio", "Fund", "120", "Foliono", "1200002002"), "Table", "Error_Code"))
        Assert.DoesNotContain("1200002002", Column(Ask("GetFoliobyUserid", "Fund", "", "Userid", "ravi.kumar"), "DtData", "Acno"))

        ' A wrong OTP answers 1 and an empty refno answers 103; only the right OTP with refno 5001
        ' answers 0 and brings the folio back.
        Assert.Equal("1", Cell(Ask("AssociateFolio", "refno", "5001", "otp", "000000", "modulename", "K", "customfund", ""), "Dtinformation", "Error_Code"))
        Assert.Equal("103", Cell(Ask("AssociateFolio", "refno", "", "otp", "731904", "modulename", "K", "customfund", ""), "Dtinformation", "Error_Code"))
        Assert.Equal("0", Cell(Ask("AssociateFolio", "refno", "5001", "otp", "731904", "modulename", "K", "customfund", ""), "Dtinformation", "Error_Code"))
        Assert.Contains("1200002002", Column(Ask("GetFoliobyUserid", "Fund", "", "Userid", "ravi.kumar"), "DtData", "Acno"))
    End Sub

    <Fact>
    Public Sub TheMailedReferenceAndOtpLinkAFamilyMembersFoliosAndTheOwnersOwn()
        ' Asks for a PIN by PAN and relation, then takes the reference and OTP from the mail sent
        ' to the folio holder. A wrong OTP must fail before the right one links the folio.
        Dim link = Sub(userId As String, pan As String, relation As String)
                       Dim before As Integer = MailReceived().Length
                       Assert.Equal("0", Cell(Ask("GetOnlinePIN", "Userid", userId, "pan", pan, "mobile", "", "relation", relation), "Dtinformation", "Error_Code"))
                       Dim mail As String = MailText(MailReceived().Skip(before).Single())
                       Assert.Contains("To: meena.iyer@example.com", mail)   ' the folio holder's address
                       ' The refno value runs up to the next '&' in the mailed link, and Decode
                       ' reverses the Encode used to build it.
                       Dim refno As String = New EncodingDecoding().Decode(Text.RegularExpressions.Regex.Match(mail, "refno=([^&]+)&").Groups(1).Value)
                       Dim otp As String = Text.RegularExpressions.Regex.Match(mail, "OTP \((\d+)\)").Groups(1).Value
                       Assert.Equal("1", Cell(Ask("AssociateFolio", "refno", refno, "otp", "000000", "modulename", "K", "customfund", ""), "Dtinformation", "Error_Code"))
                       Assert.Equal("0", Cell(Ask("AssociateFolio", "refno", refno, "otp", otp, "modulename", "K", "customfund", ""), "Dtinformation", "Error_Code"))
                       Assert.Contains("1170001002", Column(Ask("GetFoliobyUserid", "Fund", "", "Userid", userId), "DtData", "Acno"))
                   End Sub
        link("ravi.kumar", "ABCPI5678K", "SPOUSE")
        link("meena.iyer", "ABCPI5678K", "SELF")
        ' A PAN with no folios answers 1 instead of sending a mail.
        Assert.Equal("1", Cell(Ask("GetOnlinePIN", "Userid", "ravi.kumar", "pan", "ZZZPZ0000Z", "mobile", "", "relation", "SPOUSE"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub FolioLookupsListFoliosSchemesAndTheFolioMail()
        ' Both folios of the PAN are listed, though they sit under different fund codes.
        Dim folios = Column(Ask("GetFoliosByPan", "Fund", "", "PAN", "ABCPK1234F", "Customfund", "", "ModuleName", "K"), "DtData", "Acno")
        Assert.Contains("1170001001", folios)
        Assert.Contains("1200002002", folios)

        Dim schemes = Ask("GetSchemeDetailsByFolio", "fund", "117", "acno", "1170001001", "trtype", "P", "branch", "WEB", "assetclass", "", "planmode", "DR", "plandivtype", "GR", "errno", "0")
        Assert.Contains("LF", Column(schemes, "DtData", "Scheme"))
        Assert.Equal("190.545", Cell(schemes, "DtData", "Units"))

        Assert.Equal("ravi.kumar@example.com", CallDataSet("GetMailID", "Fund", "120", "acno", "1200002002").Tables(0).Rows(0)("Email"))
        ' An unknown folio (999) answers 1.
        Assert.Equal("1", Cell(Ask("Ktrack_Invdetailsbyfolio", "Fund", "117", "Acno", "999"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub PortfolioValuesAFolioAtItsLatestNav()
        ' The checks are consistent with an investment of 9800: 10000.51 − 9800 = 200.51 gain, and
        ' 200.51 / 9800 × 100 = 2.046, shown as 2.05.
        Dim p = Ask("PortfolioInvestmentDetails", "Fund", "120", "Scheme", "BF", "Plan", "DR", "Opt", "GR", "Folio", "1200002002")
        Assert.Equal("10000.51", Cell(p, "DtData", "CurrentValue"))
        Assert.Equal("200.51", Cell(p, "DtData", "Gain"))
        Assert.Equal("2.05", Cell(p, "DtData", "AbsoluteReturn"))
        Assert.Equal("0.07", Cell(Ask("PortfolioInvestmentDetails", "Fund", "117", "Scheme", "LF", "Plan", "DR", "Opt", "GR", "Folio", "1170001001"), "DtData", "XIRR"))   ' one purchase: its yearly rate
        Dim eq = Ask("PortfolioInvestmentDetails", "Fund", "117", "Scheme", "EQ", "Plan", "DR", "Opt", "GR", "Folio", "1170001001")
        Assert.Equal("18.12", Cell(eq, "DtData", "XIRR"))   ' -5000 on 15 Jun, -4500 on 5 Nov, 9999.99 at the NAV of 11 Dec
    End Sub

    <Fact>
    Public Sub TransactionHistoryAndTheStatusOfOneTransaction()
        Dim history = Ask("GetTrxnDatabyFund", "Fund", "117", "Uid", "ravi.kumar", "PAN", "ABCPK1234F", "InvdDistFlag", "I", "AcNo", "")
        ' Assert.Subset's first argument is the superset, so the history must contain at least
        ' transactions 1, 2 and 3.
        Assert.Subset(New HashSet(Of String)(Column(history, "Table1", "Ihno")), New HashSet(Of String)({"1", "2", "3"}))
        Assert.Equal("SIP", Cell(Ask("GetTransactionStatus", "IhNo", "2"), "Dtdata", "TrType"))
        Assert.Equal("Meena Iyer", Cell(Ask("GetIhnoDetails", "Fund", "117", "Ihno", "5", "errno", "0"), "Table1", "InvName"))
        ' The same call with errno "x" instead of "0" answers 100.
        Assert.Equal("100", Cell(Ask("GetIhnoDetails", "Fund", "117", "Ihno", "5", "errno", "x"), "Dtinformation", "Error_Code"))

        ' This call returns a DataSet directly, not the table dictionary that Ask reads.
        Dim legacy As DataTable = CallDataSet("InsertMailBackSOARequestInvestorStatus", "strfund", "117", "trtype", "P", "acno", "1170001001", "chqno", "", "Amc", "117", "Pan", "ABCPK1234F", "Applino", "TXN1003").Tables(0)
        Assert.Equal("Processed", legacy.Rows(0)("Status"))
    End Sub

    <Fact>
    Public Sub DividendsOfAPanAndTheirSummaryForAPeriod()
        Dim paid = Ask("GetDividend", "Fund", "117", "Uid", "ravi.kumar", "PAN", "ABCPK1234F", "Customfund", "")
        ' Sorting makes the check independent of the order in which rows come back.
        Assert.Equal({"257.6", "285.82"}, Column(paid, "DtData", "Amount").OrderBy(Function(a) a).ToArray())
        ' Only the 285.82 dividend falls between 2026-10-01 and 2027-03-31, so the summary holds
        ' fund 117 alone.
        Dim summary = Ask("DividendSummaryReport", "Pan", "ABCPK1234F", "FromDate", "2026-10-01", "ToDate", "2027-03-31", "Ip", "10.0.0.1", "Period", "C")
        Assert.Equal({"117"}, Column(summary, "DtData", "Fund"))
        Assert.Equal("285.82", Cell(summary, "DtData", "TotalAmount"))
    End Sub

    ''' <summary>
    ''' The fund (117) and the remaining fields are fixed; tests vary only scheme, mail, flag, dates
    ''' and day count.
    ''' </summary>
    Private Shared Function Nav(ByVal scheme As String, ByVal emailid As String, ByVal navflag As String, ByVal fromdate As String, ByVal todate As String, ByVal noofdays As String) As Dictionary(Of String, Object)
        Return Ask("GetNav", "Schemecode", scheme, "fundcode", "117", "emailid", emailid, "navflag", navflag, "fromdate", fromdate, "todate", todate,
                   "noofdays", noofdays, "ReqBy", "I", "Agent", "", "Folio", "", "LoginMode", "N", "ErrNo", "0", "ErrMsg", "")
    End Function

    <Fact>
    Public Sub NavLatestHistoricAndGraph()
        Dim latest = Nav("", "ravi.kumar@example.com", "L", "", "", "0")
        Assert.Subset(New HashSet(Of String)(Column(latest, "DtData", "Scheme")), New HashSet(Of String)({"EQ", "LF", "TS"}))
        Assert.Equal("52.481", Cell(latest, "DtData", "NAV"))
        ' A historic query with noofdays 2 returns the two latest dates in the range, newest
        ' first.
        Assert.Equal({"2026-12-11", "2026-12-10"}, Column(Nav("EQDRGR", "ravi.kumar@example.com", "H", "2026-12-01", "2026-12-11", "2"), "DtData", "NAVDate"))
        Dim graph = Ask("GetNAVGraph", "Fund", "117", "Scheme", "EQ", "Plan", "DR", "flag", "1M")
        ' The one-month graph lists its dates oldest first.
        Assert.Equal({"2026-12-09", "2026-12-10", "2026-12-11"}, Column(graph, "Table1", "NAVDate"))
    End Sub

    <Fact>
    Public Sub GetNavChecksItsInputs()
        ' Error codes in turn: no mail 103, unknown flag X 104, no from-date 113, impossible date
        ' 2026-13-45 114, a to-date of tomorrow 120, and zero days 117.
        Assert.Equal("103", Cell(Nav("EQ", "", "L", "", "", "0"), "Dtinformation", "Error_Code"))
        Assert.Equal("104", Cell(Nav("EQ", "a@example.com", "X", "", "", "0"), "Dtinformation", "Error_Code"))
        Assert.Equal("113", Cell(Nav("EQ", "a@example.com", "H", "", "2026-12-11", "2"), "Dtinformation", "Error_Code"))
        Assert.Equal("114", Cell(Nav("EQ", "a@example.com", "H", "2026-13-45", "2026-12-11", "2"), "Dtinformation", "Error_Code"))
        ' Tomorrow is worked out from Date.Today, so the to-date lies in the future on every run.
        Assert.Equal("120", Cell(Nav("EQ", "a@example.com", "H", "2026-12-01", Date.Today.AddDays(1).ToString("yyyy-MM-dd"), "2"), "Dtinformation", "Error_Code"))
        Assert.Equal("117", Cell(Nav("EQ", "a@example.com", "H", "2026-12-01", "2026-12-11", "0"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub NavAlertSubscriptionShowsInTheNextCheck()
        ' A fresh random address keeps the first check at "N" on every run, whatever earlier runs
        ' subscribed.
        Dim mail As String = "nav." & Guid.NewGuid().ToString("N").Substring(0, 8) & "@example.com"
        Assert.Equal("N", CallDataSet("InsertMailBackSOARequestNavSubsChkMailid", "emailid", mail).Tables(0).Rows(0)("Subscribed"))
        Assert.Equal("Y", CallDataSet("InsertMailBackSOARequestNavSubsMailidInsert", "emailid", mail).Tables(0).Rows(0)("Subscribed"))
        Assert.Equal("Y", CallDataSet("InsertMailBackSOARequestNavSubsChkMailid", "emailid", mail).Tables(0).Rows(0)("Subscribed"))
    End Sub

End Class
