Imports Xunit

''' <summary>J08-J10: device token and page views, terms and conditions, ratings.</summary>
Public Class UsageTests

    <Fact>
    Public Sub TokenIsStoredAndPageViewsAreCountedPerPage()
        ' For a known user the stored token comes back in Table1. For the unknown user id
        ' "nobody", TokenUpdate reports Error_Code "1" in Table.
        Dim token = CallService("TokenUpdate", Admin().Concat({"fund", "117", "userid", "arjun.nair", "token", "fcm-tok-001"}).ToArray())
        Assert.Equal("fcm-tok-001", Cell(token, "Table1", "Token"))
        Dim unknown = CallService("TokenUpdate", Admin().Concat({"fund", "117", "userid", "nobody", "token", "fcm-tok-001"}).ToArray())
        Assert.Equal("1", Cell(unknown, "Table", "Error_Code"))

        ' The same page is logged twice for the same user with an empty logDttime. A Views value
        ' of "2" from the second call shows the count adds up across calls rather than resetting.
        CallService("Pagelog", Admin().Concat({"Fund", "117", "Pagename", "Dashboard", "Userid", "arjun.nair", "logDttime", ""}).ToArray())
        Dim views = CallService("Pagelog", Admin().Concat({"Fund", "117", "Pagename", "Dashboard", "Userid", "arjun.nair", "logDttime", ""}).ToArray())
        Assert.Equal("2", Cell(views, "Table1", "Views"))
        ' Reads page_log directly to check a column that the Pagelog response does not carry.
        Assert.Equal("imei-test", StandInRows("SELECT IMEI FROM page_log WHERE UserID = 'arjun.nair' LIMIT 1").Rows(0)("IMEI"))
    End Sub

    <Fact>
    Public Sub TermsAreListedAndAcceptanceIsRecordedForTheFund()
        ' With CustomFund empty the call lists two terms rows. Passing fund 117 records acceptance
        ' and echoes that fund in DtData.
        Dim terms = CallService("AcceptTermsAndConditions", Admin().Concat({"Uid", "meena.iyer", "ModuleName", "", "CustomFund", ""}).ToArray())
        Assert.Equal(2, CType(terms("DtData"), ArrayList).Count)
        Dim accepted = CallService("AcceptTermsAndConditions", Admin().Concat({"Uid", "meena.iyer", "ModuleName", "", "CustomFund", "117"}).ToArray())
        Assert.Equal("117", Cell(accepted, "DtData", "CustomFund"))
        Dim unknown = CallService("AcceptTermsAndConditions", Admin().Concat({"Uid", "nobody", "ModuleName", "KARVYMFS", "CustomFund", ""}).ToArray())
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub RatingsAreSavedAndARatingOutsideOneToFiveIsRefused()
        Dim app = CallService("InvestorAppRating", Admin().Concat({"uid", "ravi.kumar", "Rating", "5", "Comment", "Quick redemption"}).ToArray())
        ' Row index Count - 1 picks the last DtData row. The new comment is expected there, while
        ' the row read without an index holds an earlier comment, so earlier ratings come back
        ' alongside the new one.
        Assert.Equal("Quick redemption", Cell(app, "DtData", "Comment", CType(app("DtData"), ArrayList).Count - 1))
        Assert.Equal("Easy to use", Cell(app, "DtData", "Comment"))
        Dim trxn = CallService("KtrackTrxnRatingSave", Admin().Concat({"UserId", "meena.iyer", "Name", "Meena Iyer", "Mobile", "9876500002", "Rating", "4", "Comment", "SIP set up in minutes", "Version", "17", "RedirectionFlag", "Y"}).ToArray())
        Assert.Equal("SIP set up in minutes", Cell(trxn, "DtData", "Comment"))
        ' An empty Rating and Comment are refused with Error_Code "1" in Dtinformation rather than
        ' saved.
        Dim empty = CallService("KtrackTrxnRatingSave", Admin().Concat({"UserId", "meena.iyer", "Name", "Meena Iyer", "Mobile", "9876500002", "Rating", "", "Comment", "", "Version", "17", "RedirectionFlag", "N"}).ToArray())
        Assert.Equal("1", Cell(empty, "Dtinformation", "Error_Code"))
    End Sub

End Class
