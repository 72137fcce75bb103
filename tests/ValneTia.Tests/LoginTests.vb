Imports Xunit

''' <summary>J01: an investor logs in.</summary>
Public Class LoginTests

    <Fact>
    Public Sub InvestorLogsInAndEveryAnswerIsLogged()
        ' The _v17 login also takes Token and CustomFund. Success gives Error_Code "0" and the
        ' investor's name in DtData.
        Dim ok = CallService("GetUserLoginnew_v17", Admin().Concat({"username", "ravi.kumar", "password", "Ravi@2026", "ReqBy", "I", "LoginMode", "N", "Token", "t", "CustomFund", ""}).ToArray())
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        Assert.Equal("Ravi Kumar", Cell(ok, "DtData", "InvName"))

        ' A wrong password gives Error_Code "1", and the answer has no DtData table at all.
        Dim wrong = CallService("GetUserLoginnew", Admin().Concat({"username", "ravi.kumar", "password", "Ravi@2025", "ReqBy", "I", "LoginMode", "N"}).ToArray())
        Assert.Equal("1", Cell(wrong, "Dtinformation", "Error_Code"))
        Assert.False(wrong.ContainsKey("DtData"))
        ' The two newest log rows, newest first, are the failed login's response and then its
        ' request. The response's ReqSlno must equal the request's KMR_Slno, which links the pair.
        Dim log As DataTable = StandInRows("SELECT ReqRes, Response_Flag, ReqSlno, KMR_Slno FROM smartservice_log ORDER BY KMR_Slno DESC LIMIT 2")
        Assert.Equal("RES", log.Rows(0)("ReqRes"))
        Assert.Equal("N", log.Rows(0)("Response_Flag"))
        Assert.Equal("REQ", log.Rows(1)("ReqRes"))
        Assert.Equal(log.Rows(1)("KMR_Slno").ToString(), log.Rows(0)("ReqSlno").ToString())

        ' Admin("") sends empty admin credentials, and the service stops with Error_Code "103"
        ' before checking the login.
        Dim noAdmin = CallService("GetUserLoginnew_facebook", Admin("").Concat({"username", "ravi.kumar", "password", "Ravi@2026", "ReqBy", "I", "LoginMode", "N"}).ToArray())
        Assert.Equal("103", Cell(noAdmin, "Dtinformation", "Error_Code"))
    End Sub

End Class
