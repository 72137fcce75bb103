Imports Xunit

''' <summary>J69-J77: distributors' sign-up and users, dashboard and AUM, clients, reports, ARN look-ups,
''' empanelment, distributor-initiated transactions, links and NFO mailers, address masters.</summary>
Public Class DistributorTests

    ''' <summary>
    ''' Casts one named table of an answer to ArrayList for counting and LINQ; the Dictionary
    ''' indexer throws if the table is absent.
    ''' </summary>
    Private Function Rows(ByVal answer As Dictionary(Of String, Object), ByVal table As String) As ArrayList
        Return CType(answer(table), ArrayList)
    End Function

    <Fact>
    Public Sub J69_SignUpQueuesTheOtpSmsAndSubUsersGetTheirFundsOnlyWithTheTpin()
        ' The same user id is signed up twice: the first call gives "0", the second "2", so "2"
        ' marks a user id already signed up.
        Dim signup = Function(uid As String) CallService("DistributorSignup", Admin().Concat({"Fund", "117", "ARNCode", "ARN-67890", "UserId", uid, "OTPMsg", "Your sign-up OTP is 482913"}).ToArray())
        Assert.Equal("0", Cell(signup("kaveri.web"), "Dtinformation", "Error_Code"))
        Assert.Equal("2", Cell(signup("kaveri.web"), "Dtinformation", "Error_Code"))
        ' Only one sms_log row holds the OTP text, so the repeated sign-up queues no second SMS to
        ' the distributor's mobile.
        Assert.Equal(1, StandInRows("SELECT 1 FROM sms_log WHERE MobileNo = '9800022222' AND Msg = 'Your sign-up OTP is 482913'").Rows.Count)

        ' The sub-user is created with tpin "2468"; its result is not checked, but the
        ' registration below depends on it.
        CallService("DistributorAddUser", Admin().Concat({"Username", "kaveri.ops", "Fullname", "Kaveri Ops", "Add1", "", "Add2", "", "City", "Bengaluru", "Emailid", "ops@kaveriwealth.example", "Password", "Ops@2026", "tpin", "2468", "DistCode", "ARN-67890"}).ToArray())
        Dim reg = Function(tpin As String) CallService("DistributorAddUserReg", Admin().Concat({"Username", "kaveri.ops", "funds", "117,120", "distCode", "ARN-67890", "tpin", tpin}).ToArray())
        ' A wrong tpin is refused with "1"; the right one returns the comma-separated fund list
        ' exactly as sent.
        Assert.Equal("1", Cell(reg("0000"), "Dtinformation", "Error_Code"))
        Assert.Equal("117,120", Cell(reg("2468"), "DtData", "Funds"))
    End Sub

    <Fact>
    Public Sub J70_DashboardAumIsTheSumOfTheSchemesAum()
        Dim dashboard = CallService("Dist_Dashboard", Admin().Concat({"AgentCode", "ARN-12345", "customfund", ""}).ToArray())
        Dim schemes = CallService("GetDistributorAUM", Admin().Concat({"Fund", "117", "Agentcode", "ARN-12345", "UserId", "sunrise.admin"}).ToArray())
        ' The per-scheme AUM is summed as Decimal so the comparison is exact; for example, schemes
        ' of 1000.50 and 2000.25 require a dashboard AUM of 3000.75.
        Dim total As Decimal = Rows(schemes, "DtData").Cast(Of Dictionary(Of String, Object)).Sum(Function(r) CDec(r("AUM")))
        Assert.Equal(total, CDec(Cell(dashboard, "DtData", "AUM")))
        ' An agent code with no business is refused with "1".
        Assert.Equal("1", Cell(CallService("Dist_Dashboard", Admin().Concat({"AgentCode", "ARN-00000", "customfund", ""}).ToArray()), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J71_OnlyAClientCanBeAFavouriteAndFavouritesAreListed()
        Dim favourite = Function(pan As String) CallService("DistSavefavourite", Admin().Concat({"AgentCode", "ARN-67890", "InvPan", pan, "FavFlag", "Y", "Name", ""}).ToArray())
        ' A PAN that is not this distributor's client is refused as a favourite with "1", while a
        ' client's PAN is accepted.
        Assert.Equal("1", Cell(favourite("ABCPK1234F"), "Dtinformation", "Error_Code"))
        Assert.Equal("0", Cell(favourite("ABCPI5678K"), "Dtinformation", "Error_Code"))
        ' AllFavFlag "F" limits the listing to favourites, so its first row is the PAN just saved.
        Dim listed = CallService("Dist_AllClientDetails", Admin().Concat({"ARN", "ARN-67890", "AllFavFlag", "F", "customfund", ""}).ToArray())
        Assert.Equal("ABCPI5678K", Cell(listed, "DtData", "PAN"))
        ' Searching by name alone, with the other filters empty, finds the client's folio.
        Dim found = CallService("InvestorSearch", Admin().Concat({"Fund", "117", "Name", "Meena", "Folio", "", "Pan", "", "Mobile", "", "Email", "", "Uid", "", "Agent", "ARN-67890", "customfund", "", "InvDistFlag", "A"}).ToArray())
        Assert.Equal("1170001002", Cell(found, "Dtdata", "Acno"))
    End Sub

    <Fact>
    Public Sub J72_ReportRequestsAreQueuedAndBrokerageIsHalfAPercent()
        ' The request count is taken first because the Refno checked below is computed from it.
        Dim before As Integer = StandInRows("SELECT 1 FROM dist_report_requests").Rows.Count
        Dim soa = CallService("SOAMailBackReport", Admin().Concat({"UserId", "sunrise.admin", "Fund", "117", "StDt", "2026-04-01", "EndDt", "2026-11-30", "RepType", "D", "ARN", "ARN-12345", "Pan", "", "Freq", "", "Zippwd", "z1", "Acno", ""}).ToArray())
        Assert.Equal("0", Cell(soa, "Dtinformation", "Error_Code"))
        ' The newest SOAMailBackReport entry in smartservice_log (highest KMR_Slno) must show both
        ' the admin password and the zip password masked.
        Dim logged As String = StandInRows("SELECT Request FROM smartservice_log WHERE Request LIKE 'SOAMailBackReport%' ORDER BY KMR_Slno DESC LIMIT 1").Rows(0)(0).ToString()
        Assert.Contains("Adminpassword : ********", logged)
        Assert.Contains("Zippwd : ********", logged)
        Dim request = CallService("GetDistMailbackRequest", {"Adminusername", AdminUser, "Adminpassword", AdminPassword, "ReportNumber", "MFSD201", "Fund", "117", "FromDate", "01/04/2026", "ToDate", "30/11/2026", "ReqBy", "D", "Agent", "ARN-12345", "ZipPwd", "z1", "Userid", "sunrise.admin", "EmailID", "desk@sunrise-invest.example", "LogInFlag", "N", "Reporttype", "D"})
        ' The expected Refno assumes each of the two report requests adds one row and numbers run
        ' consecutively: with 5 rows before, the SOA request takes 6 and this one 7.
        Assert.Equal((before + 2).ToString(), Cell(request, "DtData", "Refno"))
        Dim brokerage = CallService("GetBrokerageDetails", Admin().Concat({"Fund", "117", "ReqBy", "D", "Agent", "ARN-12345"}).ToArray())
        ' Brokerage is half a percent of Amount, rounded to two places by Math.Round's default
        ' to-even rule: an Amount of 12345.67 gives 61.72835, which rounds to 61.73.
        Assert.Equal(Math.Round(CDec(Cell(brokerage, "DtData", "Amount")) * 0.005D, 2), CDec(Cell(brokerage, "DtData", "Brokerage")))

        Dim reports = Function(fund As String) CallService("GetDistMailbackList", Admin().Concat({"CustomFund", fund}).ToArray())
        ' An empty custom fund lists four reports, fund 117 has the named report at row 2, and an
        ' unknown fund is refused with "1".
        Assert.Equal(4, Rows(reports(""), "DtData").Count)
        Assert.Equal("SIP registrations", Cell(reports("117"), "DtData", "ReportName", 2))
        Assert.Equal("1", Cell(reports("999"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J73_ArnsAndEuinsAreCheckedAgainstTheRegisters()
        ' The look-up is by ARN alone, with PAN, e-mail and mobile left empty.
        Dim evsavik = CallService("EvsaVik", AdminLower().Concat({"ARNcode", "ARN-24680", "PAN", "", "Email", "", "Mobileno", "", "customfund", "117"}).ToArray())
        Assert.Equal("Deccan Fund Desk", Cell(evsavik, "DtData", "ARN_HOLDER_NAME"))
        Assert.Equal("Kaveri Wealth Partners", Cell(CallService("ValidateBrokercode", Admin().Concat({"Fund", "117", "AgentCd", "ARN-67890", "SubAgentCd", "", "ErrNo", ""}).ToArray()), "DtData", "AgentName"))
        ' Each EUIN is checked for the same broker and trade date: the first is accepted and the
        ' second, the one the later tests pair with another agent code, is refused.
        Dim euin = Function(code As String) Cell(CallService("Ktrack_EUINValidation_Taltevia", Admin().Concat({"Fund", "117", "BroCode", "ARN-12345", "SubBroCode", "", "Euin", code, "TrDate", "2026-12-14", "OutFlag", "Y", "AllowFlag", "Y"}).ToArray()), "Dtinformation", "Error_Code")
        Assert.Equal("0", euin("E123456"))
        Assert.Equal("1", euin("E678901"))
    End Sub

    <Fact>
    Public Sub J74_EmpanelmentTakesTheMailedOtpAndIsRegisteredOnce()
        CallService("GenerateEmpanelOtp", AdminLower().Concat({"fund", "117", "otp", "", "mobile", "9800022222", "email", "care@kaveriwealth.example", "arncode", "ARN-67890", "active", "Y", "ipadd", "127.0.0.1"}).ToArray())
        ' The OTP is generated by the service and read back from the active empanel_otps row,
        ' since the request sends an empty otp.
        Dim otp As String = StandInRows("SELECT OTP FROM empanel_otps WHERE ARN = 'ARN-67890' AND Active = 'Y'").Rows(0)(0).ToString()
        ' Both checks read the newest mail, so no other mail may arrive between the OTP request
        ' and these asserts.
        Assert.Contains(otp, MailText(MailReceived().Last()))
        Assert.Contains("To: care@kaveriwealth.example", MailReceived().Last())
        Dim validate = Function(code As String) Cell(CallService("ValidateEmpanelOtp", AdminLower().Concat({"arncode", "ARN-67890", "otp", code}).ToArray()), "Dtinformation", "Error_Code")
        ' A wrong code is refused and the stored code is accepted.
        Assert.Equal("1", validate("1"))
        Assert.Equal("0", validate(otp))

        Dim before As Integer = MailReceived().Length
        Dim register = Function(pan As String) CallService("Empanelment_AgentRegistration", AdminLower().Concat({"fund", "117", "arncode", "ARN-67890", "name", "Kaveri Wealth Partners", "email", "care@kaveriwealth.example", "mobile", "9800022222", "pan", pan, "bnk_name", "Deccan Rural Bank", "bnk_accno", "44005566", "bnk_ifsc", "DRBK0000456", "Euin", "E678901"}).ToArray())
        ' An empty PAN is refused; with a PAN the registration succeeds and must add exactly one
        ' mail, since Single throws otherwise.
        Assert.Equal("1", Cell(register(""), "Dtinformation", "Error_Code"))
        Assert.Equal("0", Cell(register("AAAFK2222R"), "Dtinformation", "Error_Code"))
        Assert.Contains("Empanelment  ARN-67890", MailReceived().Skip(before).Single())
        Assert.Equal("care@kaveriwealth.example", StandInRows("SELECT Email FROM empanelments WHERE PAN = 'AAAFK2222R'").Rows(0)(0))
        ' Once the ARN is registered, the ARN check answers "2".
        Assert.Equal("2", Cell(CallService("ValidateArncode_Taltevia", AdminLower().Concat({"Fund", "117", "Arncode", "ARN-67890"}).ToArray()), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J75_DistributorPurchaseWaitsForTheInvestorWhoIsMailedTheLink()
        ' The minimum SIP amount for the scheme and plan is 500.
        Assert.Equal("500", Cell(CallService("GetNavData", AdminLower().Concat({"fund", "117", "scheme", "EQ", "Plan", "DR", "Trtype", "SIP", "InvestorCategory", "I"}).ToArray()), "DtData", "MinAmount"))
        Dim before As Integer = MailReceived().Length
        Dim saved = CallService("SavePurchaseDetails_Taltevia", Admin().Concat({"i_fund", "117", "i_scheme", "EQ", "i_plan", "DR", "i_option", "GR", "i_appno", "DIT001", "i_trtype", "NEW", "i_amount", "7500", "i_macno", "1170001002",
            "i_fname", "Meena", "i_lname", "Iyer", "i_email", "meena.iyer@example.com", "i_mobileno", "9876500002", "i_disitributorid", "ARN-67890", "i_EUINno", "E678901", "i_entby", "kaveri.admin", "i_pangno", "ABCPI5678K", "Invdistflag", "M", "CustomFund", "117"}).ToArray())
        Dim ihno As String = Cell(saved, "DtData", "ihno")
        ' The saved purchase waits in pending_txns; ihno goes into the SQL without quotes, so it
        ' is expected to be numeric.
        Assert.Equal("Awaiting confirmation", StandInRows("SELECT Status FROM pending_txns WHERE Ihno = " & ihno).Rows(0)(0))
        Dim mails = MailReceived().Skip(before).Select(AddressOf MailText).ToArray()
        ' The predicate forms of Assert.Contains make the mail order free, unlike the e-mandate
        ' test; the investor's mail must carry the encoded ihno as qparam.
        Assert.Contains(mails, Function(m) m.Contains("To: meena.iyer@example.com") AndAlso m.Contains("qparam=" & CStr(New EncodingDecoding().Encode(ihno))))
        Assert.Contains(mails, Function(m) m.Contains("To: care@kaveriwealth.example"))
        ' A purchase with an empty PAN is refused with "1".
        Assert.Equal("1", Cell(CallService("SavePurchaseDetails_Taltevia", Admin().Concat({"i_fund", "117", "i_trtype", "NEW", "i_amount", "7500", "i_pangno", "", "CustomFund", "117"}).ToArray()), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J76_AnNfoLinkIsMadeAndMailedToTheDistributor()
        Dim before As Integer = MailReceived().Length
        Dim sent = CallService("SendNFOLink", Admin().Concat({"fund", "117", "scheme", "GB", "userid", "sunrise.admin", "invdistflag", "A", "arncode", "ARN-12345", "subarn", "", "subbroker", "", "euinflag", "Y", "euincode", "E123456"}).ToArray())
        Dim link As String = Cell(sent, "DtData", "nfo_link")
        ' The link's qparam is the encoded ID from the same answer, and exactly one new mail must
        ' contain the link.
        Assert.Contains("qparam=" & CStr(New EncodingDecoding().Encode(Cell(sent, "DtData", "ID"))), link)
        Assert.Contains(link, MailText(MailReceived().Skip(before).Single()))
        ' An unknown scheme code is refused with "1".
        Assert.Equal("1", Cell(CallService("SendNFOLink", Admin().Concat({"fund", "117", "scheme", "ZZ", "arncode", "ARN-12345"}).ToArray()), "Dtinformation", "Error_Code"))

    End Sub

    <Fact>
    Public Sub J77_CitiesComeByStateAndAnEmptyStateHasNone()
        Dim cities = Function(state As String) CallService("Getcitybtstate_Taltevia", AdminLower().Concat({"Customfund", "117", "state", state}).ToArray())
        ' Assert.Equal on arrays compares position by position, so the cities must come back in
        ' exactly this order.
        Assert.Equal({"Bengaluru", "Mysuru"}, Rows(cities("Karnataka"), "DtData").Cast(Of Dictionary(Of String, Object)).Select(Function(r) CStr(r("City"))).ToArray())
        ' An empty state gives no cities and is refused with "1".
        Assert.Equal("1", Cell(cities(""), "Dtinformation", "Error_Code"))
    End Sub

End Class
