Imports Xunit

''' <summary>J18-J26: statements, capital gains, valuation and transaction reports, mail-backs, CAMS holdings.</summary>
Public Class StatementTests

    ''' <summary>
    ''' Returns the statement_requests rows that match a raw SQL condition, newest ReqNo first, so
    ''' Rows(0) is always the latest matching request. The caller's text is spliced in as it stands,
    ''' so each condition must supply its own quotes around string values.
    ''' </summary>
    Private Shared Function Requests(ByVal where As String) As DataTable
        Return StandInRows("SELECT * FROM statement_requests WHERE " & where & " ORDER BY ReqNo DESC")
    End Function

    <Fact>
    Public Sub J18_StatementRequestIsQueuedForAKnownFolioOnly()
        ' Every request goes to the same fund, folio and PAN. Only the email and the statement
        ' flag vary, so each later check changes just one of those two inputs against a request
        ' that is otherwise accepted.
        Dim ask = Function(email As String, flag As String) CallService("GetAccountStatement", Admin().Concat({"ReqBy", "I", "FUND", "117", "Emailid", email, "Folio", "1170001002", "Pan", "ABCPI5678K", "Soapwd", "pdf1", "Soaflag", flag, "Broker", "", "Brokermail", "", "Userid", "meena.iyer", "LogInFlag", "Y", "FromDate", "01/04/2026", "ToDate", "30/11/2026", "StmtFlag", "D"}).ToArray())
        Dim ok = ask("meena.iyer@example.com", "O")
        ' Success comes back as the string "0" in the Error_Code column of the answer's
        ' Dtinformation table, not as a number.
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        ' Reads the newest SOA row stored for this email. The answer's message must quote that
        ' row's own ReqNo, which ties the reply to the row it wrote.
        Dim row As DataRow = Requests("Kind = 'SOA' AND Email = 'meena.iyer@example.com'").Rows(0)
        Assert.Equal("1170001002", row("Folio"))
        Assert.Contains("Request " & row("ReqNo").ToString() & " registered", Cell(ok, "Dtinformation", "Error_Message"))
        Assert.Equal("I", row("ReqBy"))
        ' InsertSOARequest uses its own field spellings and the password pdf2. That password
        ' differs from the first call's pdf1, so the row this call writes can be found by Pwd
        ' alone.
        Dim soaFields As String() = {"Fund", "117", "EmailID", "meena.iyer@example.com", "Folio", "1170001002", "Pan", "ABCPI5678K", "Soapwd", "pdf2", "Soaflag", "O", "Broker", "", "Brokermail", "",
                                     "Userid", "meena.iyer", "Loginflag", "Y", "Password", "", "Source", "APP", "reqip", "10.0.0.1", "reqBy", "I", "remarks", "for the tax return", "Device", "ANDROID"}
        Dim soa = CallService("InsertSOARequest", Admin().Concat(soaFields).ToArray())
        Assert.Equal("0", Cell(soa, "Dtinformation", "Error_Code"))
        row = Requests("Kind = 'SOA' AND Pwd = 'pdf2'").Rows(0)
        Assert.Equal("I", row("ReqBy"))
        Assert.Equal("for the tax return", row("Remarks"))

        ' Each rejection differs from the accepted call in one input. An email not on the folio
        ' gives 1, an empty flag gives 109, and an unknown flag X gives 110.
        Assert.Equal("1", Cell(ask("nobody@example.com", "O"), "Dtinformation", "Error_Code"))
        Assert.Equal("109", Cell(ask("meena.iyer@example.com", ""), "Dtinformation", "Error_Code"))
        Assert.Equal("110", Cell(ask("meena.iyer@example.com", "X"), "Dtinformation", "Error_Code"))
        ' The same valid fields sent under the admin user "nobody" are answered with 101.
        Assert.Equal("101", Cell(CallService("InsertSOARequest", Admin("nobody").Concat(soaFields).ToArray()), "Dtinformation", "Error_Code"))

        ' The mail-back insert takes ISO dates and plain name/value pairs rather than the admin
        ' prefix. Its password fi7 occurs nowhere else, so exactly one stored row must match it.
        CallDataSet("InsertMailBackSOARequesteAccountFolioInsertData", "fund", "117", "arncode", "", "acno", "1170001002", "email", "meena.iyer@example.com", "pswd", "fi7", "fdt", "2026-04-01", "tdt", "2026-11-30", "detailed", "N", "flag", "Y")
        Assert.Equal(1, Requests("Pwd = 'fi7'").Rows.Count)
    End Sub

    <Fact>
    Public Sub J19_StatementPdfIsSavedLinkedAndMailed()
        ' The mail count is taken before the call, so Skip(before) later yields only the mails
        ' this test caused.
        Dim before As Integer = MailReceived().Length
        ' Dates are sent month first here. The PDF later prints the period with month names, which
        ' confirms the service read the month and day in that order.
        Dim ok = CallService("InsertAcst_Ktrackgo_New", Admin().Concat({"Fund", "117", "Acno", "1170001002", "Sch", "TS", "Pln", "RG", "Opt", "GR", "Userid", "meena.iyer", "Fromdate", "04/01/2026", "Todate", "11/30/2026", "Remarks", "", "Detailed", "N", "Refno", "", "Requestedby", "I", "IdProof", "", "IdproofSubmitted", "", "Source", "KTRACKGO", "Macid", "", "Macip", "", "Branch", "WEB", "Language", "EN", "SoaType", "N", "MailBack", "Y", "MailId", "meena.iyer@example.com"}).ToArray())
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        Dim link As String = Cell(ok, "Dtinformation", "FilePath")
        ' The link's file name begins with the fund code followed directly by the folio number.
        Assert.StartsWith(PageClient.SiteUrl & "KtrackGo_Statements/1171170001002", link)
        ' Climbs five folders from the test output folder to the repository root, then into the
        ' site's statements folder. The file name is the part of the link after its last slash.
        Dim pdf As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "KtrackGo_Statements", link.Substring(link.LastIndexOf("/") + 1))
        Dim text As String = PdfText(pdf)
        Assert.Contains("Folio 1170001002 - Meena Iyer", text)
        Assert.Contains("Period 01-Apr-2026 to 30-Nov-2026", text)
        Assert.Contains("Closing balance 113.4800 units", text)
        ' The newest ACST row for the folio records the scheme code that was asked for.
        Assert.Equal("TS", Requests("Kind = 'ACST' AND Folio = '1170001002'").Rows(0)("Scheme"))

        ' Single() demands exactly one new mail, so a missing mail and a doubled mail both fail
        ' the test.
        Dim mail As String = MailReceived().Skip(before).Single()
        Assert.Contains("To: meena.iyer@example.com", mail)
        Assert.Contains("application/pdf", mail)

        ' Another folio and period: Ravi's equity scheme in June, its purchase and not the later SIP.
        link = Cell(CallService("InsertAcst_Ktrackgo_New", Admin().Concat({"Fund", "117", "Acno", "1170001001", "Sch", "EQ", "Pln", "DR", "Opt", "GR", "Userid", "ravi.kumar", "Fromdate", "06/01/2026", "Todate", "06/30/2026", "Remarks", "", "Detailed", "Y", "Refno", "", "Requestedby", "I", "IdProof", "", "IdproofSubmitted", "", "Source", "KTRACKGO", "Macid", "", "Macip", "", "Branch", "WEB", "Language", "EN", "SoaType", "N", "MailBack", "N", "MailId", ""}).ToArray()), "Dtinformation", "FilePath")
        ' Later statements are written to the same folder as the first, so only the file name is
        ' taken from each new link.
        text = PdfText(IO.Path.Combine(IO.Path.GetDirectoryName(pdf), link.Substring(link.LastIndexOf("/") + 1)))
        Assert.Contains("Folio 1170001001 - Ravi Kumar", text)
        Assert.Contains("Period 01-Jun-2026 to 30-Jun-2026", text)
        ' Detailed mode prints each transaction line. The closing balance equals this purchase's
        ' units because no other transaction of the folio falls inside the window.
        Assert.Contains("2026-06-15 Purchase: 5000.00 at NAV 49.8778, 100.2450 units", text)
        Assert.DoesNotContain("SIP", text)
        Assert.Contains("Closing balance 100.2450 units", text)

        ' The older operation: two schemes asked at once come in one statement.
        link = Cell(CallService("InsertAcst_Ktrackgo", Admin().Concat({"Fund", "117", "Acno", "1170001001", "Sch", "EQ,LF", "Pln", "DR,DR", "Opt", "GR", "Userid", "ravi.kumar", "Fromdate", "04/01/2026", "Todate", "11/30/2026", "Remarks", "", "Detailed", "N", "Refno", "", "Requestedby", "I", "IdProof", "", "IdproofSubmitted", "", "Source", "KTRACKGO", "Macid", "", "Macip", "", "Branch", "WEB", "Language", "EN", "SoaType", "N", "MailBack", "N", "MailId", ""}).ToArray()), "DtData", "Fdata")
        ' The older operation answers its link under DtData/Fdata rather than
        ' Dtinformation/FilePath. Its comma-separated schemes and plans pair by position, so both
        ' scheme names must appear in the one PDF.
        text = PdfText(IO.Path.Combine(IO.Path.GetDirectoryName(pdf), link.Substring(link.LastIndexOf("/") + 1)))
        Assert.Contains("Taltevia Equity Fund - Direct Growth", text)
        Assert.Contains("Taltevia Liquid Fund - Direct Growth", text)
        ' A statement that cannot be printed (its start date is no date) is not found.
        Dim notPrinted = CallService("GetAccountStatement_ByACno", Admin().Concat({"Fund", "117", "ACno", "1170001001", "Scheme", "EQ", "Plan", "DR", "Option", "GR", "Userid", "ravi.kumar", "FrmDt", "bad", "ToDt", "30/11/2026", "Remarks", "", "Detail", "N", "Refno", "", "RequestedBy", "I", "IdProof", "", "IDproofSubmitted", "", "Source", "", "MacId", "", "MacIp", "", "Branch", "WEB", "Language", "EN", "SOAtype", "N"}).ToArray())
        ' This failure is reported in Table1 rather than in Dtinformation.
        Assert.Equal("File Not Found", Cell(notPrinted, "Table1", "Error_Message"))
    End Sub

    <Fact>
    Public Sub J20_ConsolidatedStatementRequestsAreQueuedWithTheirDates()
        ' The dates go in month first and are stored as day, month name and year, as the two
        ' asserts below show.
        Assert.Equal("Success", CallPlain("AccountStatementByEmailId", True, "StatementType", "D", "FromDate", "04/01/2026", "ToDate", "11/30/2026", "Password", "cas1", "EmailId", "meena.iyer@example.com", "Period", "106", "AsOn", "", "RequestIP", "10.0.0.1", "AccountStatementType", "pdf"))
        Dim cas As DataRow = Requests("Kind = 'CAS' AND Email = 'meena.iyer@example.com'").Rows(0)
        Assert.Equal("01-Apr-2026", cas("FromDate"))
        Assert.Equal("30-Nov-2026", cas("ToDate"))

        Assert.Equal("Success", CallPlain("ConsolidatedAccountStaement", True, "StatementType", "D", "FromDate", "04/01/2026", "ToDate", "11/30/2026", "Password", "cas2", "EmailId", "meena.iyer@example.com", "PAN", "ABCPI5678K", "Period", "KFIN", "AsOn", "", "RequestIP", "10.0.0.1"))
        Assert.Equal("B", Requests("Kind = 'CAS' AND PAN = 'ABCPI5678K'").Rows(0)("ReqBy"))
    End Sub

    <Fact>
    Public Sub J21_CanStatementIsQueuedForAKnownCan()
        ' Only the CAN varies between calls. Dates, password and the other flags are one fixed
        ' valid request.
        Dim ask = Function(can As String) CallService("Ktrack_mailer_cannogetdata", Admin().Concat({"i_can", can, "i_fromdate", "01/04/2026", "i_todate", "30/11/2026", "i_password", "can1", "i_status", "N", "i_reqip", "10.0.0.1", "i_detailed", "Y", "i_source", "APP"}).ToArray())
        Dim ok = ask("15012345AB")
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        ' The answer returns the email registered to the CAN, which is where the statement is
        ' sent.
        Assert.Equal("ravi.kumar@example.com", Cell(ok, "DtData", "Email"))
        ' A CAN that is not registered is answered with 1.
        Assert.Equal("1", Cell(ask("99999999ZZ"), "Dtinformation", "Error_Code"))

        ' The older operation answers with plain text that names the CAN and its registered email,
        ' not with a table.
        Dim legacy As String = CallPlain("InsertCanBaseAccountStmt", False, "i_StatementType", "D", "i_can", "15012345AB", "i_fromdate", "01/04/2026", "i_todate", "30/11/2026", "i_password", "can1", "i_reqip", "10.0.0.1", "i_TimePeriod", "P")
        Assert.Contains("The statement of CAN 15012345AB will be mailed to ravi.kumar@example.com", legacy)
    End Sub

    <Fact>
    Public Sub J22_CapitalGainsStatementIsMailedForARegisteredFolio()
        Dim before As Integer = MailReceived().Length
        ' This operation answers with JSON text. Deserializing it into a dictionary lets Cell read
        ' it like the other answers. Its error column is ErrorCode, without the underscore.
        Dim ok = New Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(CallPlain("InsertCapitalGainsByFolio", False, "Fund", "120", "Folio", "1200002002", "FromDate", "04/01/2025", "ToDate", "03/31/2026", "Password", "cg1"))
        Assert.Equal("0", Cell(ok, "Table", "ErrorCode"))
        Dim mail As String = MailReceived().Skip(before).Single()
        Assert.Contains("To: ravi.kumar@example.com", mail)
        Assert.Contains("Capital Gains statement", mail)
        Assert.Contains("application/pdf", mail)
        ' The request row for the folio ends with status Mailed.
        Assert.Equal("Mailed", Requests("Kind = 'CG' AND Folio = '1200002002'").Rows(0)("Status"))
        Dim statements As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "App_Data", "Capitalgains")
        ' The statement is taken to be the most recently written file in the capital gains folder.
        ' That is why the mail is checked first: the call has just written it.
        Dim text As String = PdfText(New IO.DirectoryInfo(statements).GetFiles().OrderBy(Function(f) f.LastWriteTimeUtc).Last().FullName)
        Assert.Contains("Folio 1200002002 - Ravi Kumar", text)
        Assert.Contains("Period 01-Apr-2025 to 31-Mar-2026", text)
        ' Gain is the proceeds less the cost: 3010.00 − 2800.00 = 210.00 on 100 units redeemed.
        Assert.Contains("2026-02-16 Redemption: 100.0000 units for 3010.00, cost 2800.00, gain 210.00", text)

        ' A folio with no registered email gets a plain-text refusal instead of JSON.
        Assert.Contains("Email id is not registered with us", CallPlain("InsertCapitalGainsByFolio", False, "Fund", "120", "Folio", "1209999999", "FromDate", "04/01/2025", "ToDate", "03/31/2026", "Password", "cg1"))

        ' The by-email operation takes day-first dates, unlike the month-first dates of the
        ' by-folio call above.
        Dim byMail = CallService("CapitalGainsByEmailID", Admin().Concat({"Email", "ravi.kumar@example.com", "fromdt", "01/04/2025", "todate", "31/03/2026", "Password", "cg2", "PAN", "ABCPK1234F", "trtype", "", "distUid", "", "distCode", "", "StmtFlag", "D", "customfund", ""}).ToArray())
        Assert.Equal("0", Cell(byMail, "Dtinformation", "Error_Code"))
        ' References made by this operation start with WBCAP.
        Assert.StartsWith("WBCAP", Cell(byMail, "DtData", "RefNo"))
    End Sub

    <Fact>
    Public Sub J23_NetWorthIsValuedAtTheLatestNav()
        ' Funds and dates are left empty, so the valuation covers the PAN as a whole. The answer
        ' holds three DtData rows, and the first row's CurrentValue is read.
        Dim ok = CallService("Ktrack_NetWorthPortfolio", Admin().Concat({"funds", "", "pan", "ABCPK1234F", "pswd", "pv1", "myIp", "10.0.0.1", "pagetype", "PV", "emailid", "ravi.kumar@example.com", "fromdate", "", "todate", ""}).ToArray())
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        Assert.Equal(3, ok("DtData").Count)
        Assert.Equal("9999.99", Cell(ok, "DtData", "CurrentValue"))

        Dim unknown = CallService("Ktrack_NetWorthPortfolio", Admin().Concat({"funds", "", "pan", "ABCPK1234F", "pswd", "pv1", "myIp", "10.0.0.1", "pagetype", "PV", "emailid", "meena.iyer@example.com", "fromdate", "", "todate", ""}).ToArray())
        ' The same PAN paired with an email not registered to it is answered with 1.
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J24_TransactionReportListsFundsAndQueuesTheReport()
        ' With opt E the answer lists each fund held under the email as a Fund element.
        Dim funds As String = CallPlain("InsertMailBackSOARequestemailpan", False, "opt", "E", "mailid", "ravi.kumar@example.com", "pan", "")
        Assert.Contains("<Fund>117</Fund>", funds)
        Assert.Contains("<Fund>120</Fund>", funds)
        ' The caller supplies its own refno, the funds as a comma list and ISO dates. The stored
        ' row is found by that refno.
        Dim report As String = CallPlain("InsertMailBackSOARequesttranactionReport", False, "refno", "WITR7001", "reqtype", "E", "reqname", "ravi.kumar@example.com", "funds", "117,120", "fdt", "2026-04-01", "tdt", "2026-11-30", "rdt", "2026-12-14", "pswd", "tr1")
        Assert.Contains("<RefNo>WITR7001</RefNo>", report)
        ' The stored ToDate carries a midnight time part after the date that was sent.
        Assert.Equal("2026-11-30 00:00:00", Requests("RefNo = 'WITR7001'").Rows(0)("ToDate"))
    End Sub

    <Fact>
    Public Sub J25_MailBackStatusShowsTheUsersRequests()
        ' Places a request with pagetype PV so that the status list has a fresh row. This plain
        ' answer is JSON with a numeric Error_Code.
        Dim pv = CallPlain("InsertMailBackSOARequestByPanRpt", True, "funds", "120", "pan", "ABCPK1234F", "pswd", "pv1", "myIp", "10.0.0.1", "pagetype", "PV", "emailid", "ravi.kumar@example.com")
        Assert.Contains("""Error_Code"":0", pv)
        ' Credentials and device fields are written out in full here instead of coming from
        ' Admin().
        Dim status = CallService("GetMailBackRequestStatus", {"Adminusername", AdminUser, "Adminpassword", AdminPassword, "IMEI", "imei-test", "OS", "ANDROID", "APKVER", "17", "UserId", "ravi.kumar", "Agent", "", "FromDate", ""})
        Assert.Equal("0", Cell(status, "Dtinformation", "Error_Code"))
        ' The first status row is the PV request just placed.
        Assert.Equal("PV", Cell(status, "DtData", "ReportType"))
        ' At least one other row is an SOA request that was already mailed.
        Assert.True(CType(status("DtData"), ArrayList).Cast(Of Object)().Any(Function(r) r("ReportType") = "SOA" AndAlso r("Status") = "Mailed"))

        Dim frequent = CallService("ktrack_frequent_mailback_request", Admin().Concat({"UserId", "ravi.kumar"}).ToArray())
        ' Uses at least three rows rather than an exact count, so rows added by other tests do not
        ' break it.
        Assert.True(frequent("DtData").Count >= 3)
    End Sub

    <Fact>
    Public Sub J26_CamsHoldingsJoinTheConsolidatedPortfolio()
        Dim ok = CallService("GetCAMSAccountStatementData", Admin().Concat({"Pan", "ABCPK1234F", "UserId", "ravi.kumar", "FromDate", "", "ToDate", ""}).ToArray())
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        ' Row index 1 is the second consolidated row, the one whose Source is the other registrar,
        ' valued as shown.
        Assert.Equal("CAMS", Cell(ok, "ConsolidatedData", "Source", 1))
        Assert.Equal("45597.26", Cell(ok, "ConsolidatedData", "CurrentValue", 1))
        ' Four rows in FolioData are expected for this PAN.
        Assert.Equal(4, ok("FolioData").Count)

        Dim unknown = CallService("GetCAMSAccountStatementData", Admin().Concat({"Pan", "ZZZZZ9999Z", "UserId", "", "FromDate", "", "ToDate", ""}).ToArray())
        ' A PAN with no holdings and no user id is answered with 1.
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))
    End Sub

End Class
