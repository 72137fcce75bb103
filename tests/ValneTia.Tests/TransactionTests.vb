Imports Xunit

''' <summary>J27-J34: buy more, redeem, switch, instant redemption, new-investor purchase, masters, SIPs.</summary>
Public Class TransactionTests

    ''' <summary>
    ''' Prepends the Admin() credential pairs, so tests pass only the operation's own fields.
    ''' </summary>
    Private Shared Function Call2(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat(namesAndValues).ToArray())
    End Function

    ''' <summary>
    ''' Casts one answer table to IList for counting and for LINQ over its rows.
    ''' </summary>
    Private Shared Function Rows(ByVal answer As Dictionary(Of String, Object), ByVal table As String) As IList
        Return CType(answer(table), IList)
    End Function

    ''' <summary>
    ''' Returns the lowest SipId for a folio and scheme as a string. The values are spliced into the
    ''' SQL as they stand.
    ''' </summary>
    Private Shared Function SipId(ByVal acno As String, ByVal scheme As String) As String
        Return StandInRows("SELECT SipId FROM sips WHERE Acno = '" & acno & "' AND Scheme = '" & scheme & "' ORDER BY SipId LIMIT 1").Rows(0)(0).ToString()
    End Function

    <Fact>
    Public Sub BuyMoreRedeemAndSwitchAreSavedAndTheDistributorIsMailed()
        Dim before As Integer = MailReceived().Length
        Dim buy = Call2("SentpurchasemailRed", "i_Fund", "117", "i_Scheme", "EQ", "i_Plan", "DR", "i_Option", "G", "i_Acno", "1170001002", "i_UntAmtValue", "1500", "i_Userid", "meena.iyer", "i_InvDistFlag", "I", "trtype", "P", "PanNo", "ABCPI5678K", "Desci", "x~I")
        ' The purchase is looked up by the ID in the answer and must be stored as Payment Pending.
        Assert.Equal("Payment Pending", StandInRows("SELECT Status FROM transactions WHERE Ihno = " & Cell(buy, "DtData", "ID")).Rows(0)(0))
        ' Self-join: the newest RES row is joined back to its request row through ReqSlno =
        ' KMR_Slno. That request's text must begin with the operation name.
        Dim log As DataTable = StandInRows("SELECT r.ReqSlno, q.Request FROM smartservice_log r JOIN smartservice_log q ON q.KMR_Slno = r.ReqSlno WHERE r.ReqRes = 'RES' ORDER BY r.KMR_Slno DESC LIMIT 1")
        Assert.StartsWith("SentpurchasemailRed", log.Rows(0)("Request").ToString())

        Dim red = Call2("PurchaseSaveAllTransaction", "i_Fund", "117", "i_Scheme", "TS", "i_Plan", "RG", "i_Option", "G", "i_Acno", "1170001002", "i_RedFlg", "P", "i_UntAmtFlg", "U", "i_UntAmtValue", "10", "i_Userid", "meena.iyer", "i_InvDistFlag", "I", "trtype", "R", "PanNo", "ABCPI5678K", "Desci", "x~I", "o_ErrNo", "0", "Otp", "4321")
        ' Ten units redeemed (i_UntAmtFlg U) are answered as 881.2, which is 88.12 per unit.
        Assert.Equal("881.2", Cell(red, "DtData", "Amount"))
        Dim swt = Call2("SentpurchasemailRed_SaveRedSwt", "i_Fund", "117", "i_Scheme", "TS", "i_Plan", "RG", "i_Option", "G", "i_Acno", "1170001002", "i_RedFlg", "P", "i_UntAmtFlg", "A", "i_UntAmtValue", "1000", "i_Userid", "meena.iyer", "i_InvDistFlag", "I", "i_Tfund", "117", "i_Tscheme", "EQ", "i_Tplan", "DR", "i_Toption", "G", "trtype", "S", "PanNo", "ABCPI5678K", "Desci", "x~I", "o_ErrNo", "0")
        ' The stored row for the switch's refno is the Switch In leg.
        Assert.Equal("Switch In", StandInRows("SELECT TrType FROM transactions WHERE RefNo = '" & Cell(swt, "DtData", "REFNO") & "'").Rows(0)(0))
        ' A distributor-made redemption uses InvDistFlag A, with the ARN as the user id.
        Dim dist = Call2("Savetransaction_red", "i_Fund", "117", "i_Scheme", "TS", "i_Plan", "RG", "i_Option", "G", "i_Acno", "1170001002", "i_RedFlg", "P", "i_UntAmtFlg", "A", "i_UntAmtValue", "700", "i_Userid", "ARN-67890", "i_pangno", "ABCPI5678K", "i_InvDistFlag", "A", "o_ErrNo", "0", "ARNCode", "ARN-67890")
        Assert.Equal("0", Cell(dist, "Dtinformation", "Error_Code"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        ' The new mails include an OTP mail to the investor and a REDEMPTION mail to the
        ' distributor.
        Assert.Contains(mails, Function(m) m.Contains("To: meena.iyer@example.com") AndAlso m.Contains("OTP"))
        Assert.Contains(mails, Function(m) m.Contains("To: care@kaveriwealth.example") AndAlso m.Contains("REDEMPTION"))

        Dim tooMuch = Call2("SentpurchasemailRed", "i_Fund", "117", "i_Scheme", "TS", "i_Plan", "RG", "i_Acno", "1170001002", "i_RedFlg", "P", "i_UntAmtFlg", "A", "i_UntAmtValue", "900000", "i_InvDistFlag", "I", "trtype", "R", "PanNo", "ABCPI5678K", "Desci", "x~I")
        ' An amount far above the holding is answered with 1.
        Assert.Equal("1", Cell(tooMuch, "Dtinformation", "Error_Code"))
        ' A save that fails outright answers its own error, not a missing table.
        For Each operation In {"SentpurchasemailRed", "SentpurchasemailRed_SaveRedSwt"}
            ' Fund 999 makes the save fail. The failure is reported as 100 in Dtinformation for
            ' both operations.
            Dim failed = Call2(operation, "i_Fund", "999", "i_Scheme", "TS", "i_Plan", "RG", "i_Acno", "1170001002", "i_RedFlg", "P", "i_UntAmtFlg", "A", "i_UntAmtValue", "100", "i_InvDistFlag", "I", "trtype", "R", "PanNo", "ABCPI5678K", "Desci", "x~I", "o_ErrNo", "0")
            Assert.Equal("100", Cell(failed, "Dtinformation", "Error_Code"))
        Next
    End Sub

    <Fact>
    Public Sub GetProfileAnswersTheFolioAskedForByName()
        Dim profile = Call2("GetProfile", "Fund", "120", "Acno", "1200002002")
        Assert.Equal("Ravi Kumar", Cell(profile, "DtData", "InvName"))
        ' This folio has no distributor, so ARN comes back empty.
        Assert.Equal("", Cell(profile, "DtData", "ARN"))
    End Sub

    <Fact>
    Public Sub InstantRedemptionIsCappedByTheSavedLimit()
        Dim open = Call2("InstaRedemption", "Fund", "117", "FolioNo", "1170001001", "EligibleFlag", "Y", "Output", "Y")
        ' Before any limit is saved, the first row is eligible for 4500.85 and the second row for
        ' 0.
        Assert.Equal("4500.85", Cell(open, "DtData", "EligibleAmt"))
        Assert.Equal("0", Cell(open, "DtData", "EligibleAmt", 1))
        Dim saved = Call2("KtrackRedLimitSave", "Fund", "117", "Acno", "1170001001", "Limit", "2000", "Pan", "ABCPK1234F", "UserId", "ravi.kumar")
        Assert.Equal("0", Cell(saved, "Dtinformation", "Error_Code"))
        Dim capped = Call2("InstaRedemption", "Fund", "117", "FolioNo", "1170001001", "EligibleFlag", "Y", "Output", "Y")
        ' After a limit of 2000 is saved the first row shows 2000, the smaller of the limit and
        ' the 4500.85 eligible before.
        Assert.Equal("2000", Cell(capped, "DtData", "EligibleAmt"))
        Dim otherPan = Call2("KtrackRedLimitSave", "Fund", "117", "Acno", "1170001001", "Limit", "2000", "Pan", "ABCPI5678K", "UserId", "meena.iyer")
        ' Saving a limit with a PAN that is not on the folio is answered with 1.
        Assert.Equal("1", Cell(otherPan, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub NewInvestorApplicationBecomesAFolioWithAPurchaseAndASip()
        ' Only the credential pairs, built here directly rather than through Admin().
        Dim noAdmin = {"Adminusername", AdminUser, "Adminpassword", AdminPassword}
        ' Tab 1 creates the application and answers an ID that tabs 2 and 3 and the folio creation
        ' all reuse. The birth date is sent day first and entdate month first.
        Dim tab1 = CallService("KTRACK_Newpurchasesave_New11", noAdmin.Concat({"i_id", "", "i_tab", "1", "i_pan", "ABCPN4321Q", "i_fund", "117", "i_name", "Nila Raman", "i_dob", "06/05/1992", "i_mobile", "9876500003", "i_email", "nila@example.com", "i_entdate", "12/14/2026"}).ToArray())
        Dim id As String = Cell(tab1, "DtData", "ID")
        CallService("KTRACK_Newpurchasesave_New11_New", noAdmin.Concat({"i_id", id, "i_tab", "2", "i_pan", "ABCPN4321Q", "i_dob", "06/05/1992", "i_ifsccode", "ICBK0000123", "i_bankacno", "501199887766", "i_entdate", "12/14/2026"}).ToArray())
        Dim tab3 = CallService("KTRACK_Newpurchasesave_New22", noAdmin.Concat({"i_id", id, "i_tab", "3", "i_pan", "ABCPN4321Q", "i_dob", "06/05/1992", "i_Scheme", "LF", "i_plan", "DR", "i_amount", "5000", "i_entdate", "12/14/2026"}).ToArray())
        Assert.Equal("Nila Raman", Cell(tab3, "DtData", "InvName"))

        ' Trantype KYC turns the application into a folio. Its stored DOB in ISO form shows the
        ' day-first birth date was read in that order, and its bank account comes from tab 2.
        Dim folio = Call2("NewpurFolioCreation", "Trantype", "KYC", "Id", id)
        Dim acno As String = Cell(folio, "DtData", "Acno")
        Assert.Equal("Payment Pending", Cell(folio, "DtData", "Status"))
        Assert.Equal("501199887766 1992-06-05", StandInRows("SELECT BankAcno || ' ' || DOB FROM folios WHERE Acno = '" & acno & "'").Rows(0)(0))
        ' ISIP on the same ID reuses the folio just created.
        Dim sip = Call2("NewpurFolioCreation", "Trantype", "ISIP", "Id", id)
        Assert.Equal(acno, Cell(sip, "DtData", "Acno"))

        Dim badPan = CallService("KTRACK_Newpurchasesave_New11", noAdmin.Concat({"i_id", "", "i_tab", "1", "i_pan", "NOTAPAN", "i_dob", "06/05/1992", "i_entdate", "12/14/2026"}).ToArray())
        ' A PAN that is not in PAN format is refused at tab 1.
        Assert.Equal("1", Cell(badPan, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub MastersListFundsSchemesAndSwitchTargets()
        ' Two funds are active.
        Assert.Equal(2, Rows(Call2("GetActiveFunds"), "DtData").Count)
        Dim newpur = Call2("GetMasterNewpur", "opt", "S", "fund", "117", "Requid", "ravi.kumar")
        Assert.Equal(3, Rows(newpur, "DtData").Count)
        ' The answer carries the login email in encoded form, so it is compared with Encode's
        ' output.
        Assert.Equal(CStr(New EncodingDecoding().Encode("ravi.kumar@example.com")), Cell(newpur, "DtData", "Login_MailID"))
        Assert.Equal("EQ", Cell(Call2("GetMasterNewpur_All", "Opt", "S", "Fund", "117", "SchemeType", "Equity"), "DtData", "Scheme"))
        Assert.Equal("500", Cell(Call2("GetMasterSIP", "opt", "S", "fund", "117", "Requid", "ravi.kumar"), "DtData", "MinSIPAmt"))
        Dim targets = Call2("GetOtherSchemesSwitch", "fundCode", "117", "acno", "1170001001", "trantype", "SWITCH", "Field", "S", "Scheme", "EQ", "Plan", "DR")
        ' Switch targets for an EQ source are LF and TS in that order, without EQ itself. An
        ' unknown folio is answered with 1.
        Assert.Equal({"LF", "TS"}, Rows(targets, "DtData").Cast(Of Dictionary(Of String, Object)).Select(Function(r) CStr(r("Scheme"))).ToArray())
        Assert.Equal("1", Cell(Call2("GetOtherSchemesSwitch", "fundCode", "117", "acno", "999", "trantype", "SWITCH"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub SipIsRegisteredWithItsEndDateAndTheDistributorIsMailed()
        ' Twelve monthly instalments from a yyyyMMdd start end eleven months later. The end date
        ' is answered day first.
        Assert.Equal("05/12/2027", Cell(Call2("CalcSIPEnddt", "Fund", "117", "Frequency", "Monthly", "StartDate", "20270105", "Installments", "12", "trtype", "ISIP", "sch", "EQ"), "DtData", "SIPEndDate"))
        Dim before As Integer = MailReceived().Length
        Dim saved = Call2("SIPSave", "i_fund", "117", "i_folio", "1170001002", "i_SchemeCode", "LF", "i_brokercode", "ARN-67890", "i_frequency", "Monthly", "i_SIPday", "10", "i_NoofInstalment", "12",
                          "i_SIPStartDate", "10/01/2027", "i_PerpetialSIP", "N", "i_Amount", "2500", "Option", "GR", "i_InvDistFlag", "A", "i_EntBy", "ARN-67890")
        ' The start date sent day first is echoed in ISO form, and the end date falls eleven
        ' months later.
        Assert.Equal("2027-01-10", Cell(saved, "DtData", "dd_sipstartdt"))
        Assert.Equal("2027-12-10", Cell(saved, "DtData", "dd_sipenddt"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Contains(mails, Function(m) m.Contains("To: care@kaveriwealth.example") AndAlso m.Contains("ISIP"))
        Dim listed = Call2("GetSipFundDetails", "Pan", "ABCPI5678K", "YearFlag", "", "customfund", "")
        ' The new SIP appears as Pending in the PAN's listing, found by its Ihno.
        Assert.Contains(Rows(listed, "DtData").Cast(Of Dictionary(Of String, Object)), Function(r) r("Ihno").ToString() = Cell(saved, "DtData", "ID") AndAlso CStr(r("Status")) = "Pending")

        Dim tooSmall = Call2("SIPSave", "i_fund", "117", "i_folio", "1170001002", "i_SchemeCode", "LF", "i_frequency", "Monthly", "i_NoofInstalment", "12", "i_Amount", "100", "Option", "GR", "i_InvDistFlag", "I")
        ' An amount of 100 is answered with 2, not 1.
        Assert.Equal("2", Cell(tooSmall, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub SipsAreListedByPanAndThoseDueToday()
        ' Uses at least three rows, so SIPs added by other tests do not break it.
        Assert.True(Rows(Call2("GetSipFundDetails", "Pan", "ABCPK1234F", "YearFlag", "", "customfund", ""), "DtData").Count >= 3)
        Dim today = Call2("GetSipFundDetailsToday", "Pan", "ABCPK1234F")
        ' The SIPs due today include the BF SIP of the other fund's folio.
        Assert.Contains(Rows(today, "DtData").Cast(Of Dictionary(Of String, Object)), Function(r) r("Ihno").ToString() = SipId("1200002002", "BF"))
        ' Every row's DueDate is today's date in ISO form, computed when the test runs.
        Assert.All(Rows(today, "DtData").Cast(Of Dictionary(Of String, Object)), Sub(r) Assert.Equal(Date.Today.ToString("yyyy-MM-dd"), CStr(r("DueDate"))))
        ' An unknown PAN is answered with 1.
        Assert.Equal("1", Cell(Call2("GetSipFundDetailsToday", "Pan", "ZZZZZ9999Z"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub SipCancellationIsSavedReportedAndMailed()
        Dim folios = Call2("GetFoliosForSIPCancelation", "Fund", "117", "Pan", "ABCPI5678K", "Trtype", "SIPC", "InvDistFlag", "I")
        Assert.Contains(Rows(folios, "DtData").Cast(Of Dictionary(Of String, Object)), Function(r) CStr(r("Scheme")) = "EQ")
        ' The EQ SIP is allowed for cancellation; this answer spells its column Error_code.
        Assert.Equal("0", Cell(Call2("SipNotAllowed", "Fund", "117", "Scheme", "EQ", "Plan", "DR", "Acno", "1170001002", "Ihno", "1", "ModuleName", "SIPC"), "Dtinformation", "Error_code"))
        Dim before As Integer = MailReceived().Length
        ' The termination date is sent day first.
        Dim cancel = Call2("SIPCancelSave", "Fund", "117", "scheme", "EQ", "plan", "DR", "acno", "1170001002", "trtype", "SIPC", "termdt", "14/12/2026", "invdistflag", "A", "errno", "0", "entby", "meena.iyer")
        Dim report = Call2("SIPCancellationReport", "Fund", "117", "Acno", "1170001002", "Trtype", "SIPC")
        ' The cancellation report lists the new ihno. The lowest EQ SIP of the folio is now stored
        ' as Cancelled.
        Assert.Contains(Rows(report, "Table1").Cast(Of Dictionary(Of String, Object)), Function(r) r("Ihno").ToString() = Cell(cancel, "DtData", "ihno"))
        Assert.Equal("Cancelled", StandInRows("SELECT Status FROM sips WHERE SipId = " & SipId("1170001002", "EQ")).Rows(0)(0))

        ' The folio's own distributor cancels the TS SIP. Another agent asking for the same SIP is
        ' answered with 1.
        Dim byAgent = Call2("Ktrack_Dist_SipCancellation", "Fund", "117", "Agent", "ARN-67890", "Ihno", SipId("1170001002", "TS"), "Trtype", "SIPC", "Pan", "ABCPI5678K", "Folio", "1170001002", "Uid", "ARN-67890", "Invdistflag", "A")
        Assert.Equal("0", Cell(byAgent, "Dtinformation", "Error_Code"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        ' One investor mail per cancellation gives two, plus at least one mail to the distributor.
        Assert.Equal(2, mails.Where(Function(m) m.Contains("To: meena.iyer@example.com")).Count())
        Assert.Contains(mails, Function(m) m.Contains("To: care@kaveriwealth.example"))
        Dim wrongAgent = Call2("Ktrack_Dist_SipCancellation", "Fund", "117", "Agent", "ARN-12345", "Ihno", SipId("1170001002", "TS"), "Trtype", "SIPC", "Pan", "ABCPI5678K", "Invdistflag", "A")
        Assert.Equal("1", Cell(wrongAgent, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub SipPauseWindowIsCheckedSavedAndMailed()
        Dim ihno As String = SipId("1170001001", "LF")
        Dim start As String = Cell(Call2("GetSIPPauseDate", "Fund", "117", "ihno", ihno), "DtData", "PauseStartDate")
        ' A count of 2 puts the pause end one month after the start: the first paused instalment
        ' falls on the start and the second a month later.
        Dim finish As String = Cell(Call2("PauseSIPEnddateDecider", "SrtDt", start, "Count", "2", "Fund", "117"), "DtData", "PauseEndDate")
        Assert.Equal(CDate(start).AddMonths(1).ToString("yyyy-MM-dd"), finish)
        Dim valid = Call2("SIPPauseVAlidation", "Fund", "117", "scheme", "LF", "plan", "DR", "acno", "1170001001", "sipregihno", ihno, "pausesipstdt", start, "pausesipenddt", finish)
        Assert.Equal("0", Cell(valid, "Table", "Error_Code"))
        Dim past = Call2("SIPPauseVAlidation", "Fund", "117", "scheme", "LF", "plan", "DR", "acno", "1170001001", "sipregihno", ihno, "pausesipstdt", "2020-01-14", "pausesipenddt", finish)
        ' A start date in the past is answered with 2.
        Assert.Equal("2", Cell(past, "Table", "Error_Code"))

        Dim before As Integer = MailReceived().Length
        Dim paused = Call2("SIPPause", "Fund", "117", "oldscheme", "LF", "oldplan", "DR", "acno", "1170001001", "trtype", "PAUS", "sipstdt", start, "sipenddt", finish, "noofinst", "2", "invdistflag", "A", "entby", "ARN-12345")
        Assert.Equal("PAUS", Cell(paused, "Table1", "trtype"))
        ' "=20" is the quoted-printable encoding of a space, so this matches "SIP Pause" in the
        ' encoded mail body.
        Assert.Contains(MailReceived().Skip(before), Function(m) m.Contains("To: desk@sunrise-invest.example") AndAlso m.Contains("SIP=20Pause"))
        Dim pausedList = Call2("GetSchemesPauseSIPCancellation", "Fund", "117", "acno", "1170001001", "trtype", "PAUS")
        ' The paused SIP is listed with its pause start. The other folio has none and is answered
        ' with 1.
        Assert.Contains(Rows(pausedList, "Table1").Cast(Of Dictionary(Of String, Object)), Function(r) r("Ihno").ToString() = ihno AndAlso CStr(r("PauseFrom")) = start)
        Assert.Equal("1", Cell(Call2("GetSchemesPauseSIPCancellation", "Fund", "117", "acno", "1170001002", "trtype", "PAUS"), "Table", "Error_Code"))
    End Sub

End Class
