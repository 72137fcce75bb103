Imports Xunit

''' <summary>J53: PAN / folio / bank checks; J54: penny drop; J55: bank branch look-up.</summary>
Public Class BankCheckTests

    ''' <summary>
    ''' Admin pairs with lower-case key spellings plus fixed device fields, used by the look-ups
    ''' below that take these keys.
    ''' </summary>
    Private Shared Function LowerAdmin() As String()
        Return {"adminusername", AdminUser, "adminpassword", AdminPassword, "imei", "imei-test", "os", "ANDROID", "apkver", "17"}
    End Function

    <Fact>
    Public Sub PanFolioAndBankAccountAreChecked()
        ' The same PAN, fund and folio pass with one bank account and fail with another, so the
        ' bank account is what decides the outcome; a pass also returns the matching user id.
        Dim ok = CallService("ValidateuserbyPANFOLIOBANK", Admin().Concat({"Pan", "ABCPK1234F", "Fund", "120", "Folio", "1200002002", "Bank", "501100220033", "CustomFund", "", "ModuleName", "", "UserId", "ravi.kumar"}).ToArray())
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        Assert.Equal("ravi.kumar", Cell(ok, "DtData", "UserID"))
        Dim wrongBank = CallService("ValidateuserbyPANFOLIOBANK", Admin().Concat({"Pan", "ABCPK1234F", "Fund", "120", "Folio", "1200002002", "Bank", "33004455667", "CustomFund", "", "ModuleName", "", "UserId", "ravi.kumar"}).ToArray())
        Assert.Equal("1", Cell(wrongBank, "Dtinformation", "Error_Code"))

        ' verifypan returns the PAN on record for the folio, and verifyAcno accepts that folio
        ' with its bank account number.
        Assert.Equal("ABCPI5678K", Cell(CallService("verifypan", Admin().Concat({"Fund", "117", "Acno", "1170001002"}).ToArray()), "DtData", "PAN"))
        Assert.Equal("0", Cell(CallService("verifyAcno", Admin().Concat({"Fund", "117", "Acno", "1170001002", "bnkacno", "33004455667"}).ToArray()), "Dtinformation", "Error_Code"))
        Dim pan = CallService("ValidatePAN", Admin().Concat({"Pan", "ABCPK1234F", "CustomFund", "", "ModuleName", "", "UserId", "ravi.kumar"}).ToArray())
        ' DtData holds an ArrayList of rows; this PAN is expected to match exactly two.
        Assert.Equal(2, DirectCast(pan("DtData"), ArrayList).Count)
    End Sub

    <Fact>
    Public Sub PennyDropNamesTheHolderAndAVerifiedAccountIsNotDroppedAgain()
        ' The arguments are built once so later steps can swap a single value in place and resend
        ' otherwise identical requests.
        Dim args = Admin().Concat({"IFSC", "ICBK0000123", "AccountNo", "501100220033", "MobileNo", "9876500001", "PAN", "ABCPK1234F", "InvestorName", "Ravi Kumar", "UserId", "ravi.kumar", "Fund", "117", "CustomFund", ""}).ToArray()
        Dim ok = CallService("Ktrack_PennyDrop", args)
        Assert.Equal("Y", Cell(ok, "DtData", "Msg"))
        Dim drops As DataTable = StandInRows("SELECT BeneficaryName, Status FROM penny_drops WHERE BankAccountNo = '501100220033' ORDER BY Slno")
        ' The holder name is stored upper-cased although the request sent mixed case; Slno order
        ' makes row 0 the first drop for this account.
        Assert.Equal("RAVI KUMAR", drops.Rows(0)("BeneficaryName"))

        ' Array.IndexOf finds the name's value slot because that string occurs only once in the
        ' array, so only the name changes between the two calls.
        args(Array.IndexOf(args, "Ravi Kumar")) = "Suresh Rao"
        Assert.Equal("N", Cell(CallService("Ktrack_PennyDrop", args), "DtData", "Msg"))
        ' The newest penny_drops row for the account (highest Slno) has a null Status after the
        ' mismatched name.
        Assert.True(IsDBNull(StandInRows("SELECT Status FROM penny_drops WHERE BankAccountNo = '501100220033' ORDER BY Slno DESC LIMIT 1").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub PennyDropThroughTheTokenApi()
        Dim args = Admin().Concat({"IFSC", "DRBK0000456", "AccountNo", "33004455667", "MobileNo", "9876500002", "PAN", "ABCPI5678K", "InvestorName", "Meena Iyer", "RequestType", "PD",
                                   "Fund", "117", "Consent", "Y", "APPID", "KTRACK", "CustomFund", "117", "CustomFundCode", ""}).ToArray()
        Dim ok = CallService("ValidatePennyDrop", args)
        ' This answer carries BeneName and NameMatch as top-level keys instead of inside a table,
        ' and the name comes back upper-cased.
        Assert.Equal("MEENA IYER", ok("BeneName"))
        Assert.Equal("Y", ok("NameMatch"))

        ' Only APPID changes, and the otherwise identical request fails with Status "F".
        args(Array.IndexOf(args, "KTRACK")) = "OTHER"
        Assert.Equal("F", Cell(CallService("ValidatePennyDrop", args), "Dtinformation", "Status"))
    End Sub

    <Fact>
    Public Sub BankBranchIsFoundByIfscOrMicrAndInvestorBanksAreListed()
        Dim byIfsc = CallService("GetBankdetailsByIFSC", Admin().Concat({"IFSC", "DRBK0000456", "BankName", "", "BankCity", "", "BankBranch", ""}).ToArray())
        Assert.Equal("560444003", Cell(byIfsc, "DtData", "MICR"))
        ' This call passes its name/value pairs as separate arguments instead of one concatenated
        ' array.
        Dim byMicr = CallService("getBankdetailsByMICR", "Adminusername", AdminUser, "Adminpassword", AdminPassword, "MICR", "600555002")
        Assert.Equal("ICBK0000123", Cell(byMicr, "DtData", "IFSC"))
        ' With ifsc empty the combined look-up resolves the branch from micr alone.
        Dim either = CallService("GetBankByIFSCorMICR", LowerAdmin().Concat({"ifsc", "", "micr", "560444003"}).ToArray())
        Assert.Equal("Basavanagudi", Cell(either, "DtData", "Branch"))
        Dim banks = CallService("GetinvBankDetailsBypan", LowerAdmin().Concat({"fund", "117", "pan", "ABCPK1234F", "modulename", "", "requid", "ravi.kumar", "reqsource", "APP"}).ToArray())
        ' Row index 1 picks the investor's second bank, so the row order of the answer matters.
        Assert.Equal("33004400111", Cell(banks, "DtData", "BankAcno", 1))

        ' An unknown IFSC returns a message in Dtinformation instead of a branch row.
        Dim unknown = CallService("GetBankdetailsByIFSC", Admin().Concat({"IFSC", "XXXX0000000", "BankName", "", "BankCity", "", "BankBranch", ""}).ToArray())
        Assert.Equal("Invalid IFSC code", Cell(unknown, "Dtinformation", "Error_Message"))
    End Sub

End Class
