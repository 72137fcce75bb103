Imports Xunit

''' <summary>J43-J50: the investor profile. Writes go to the minor Aarav's PAN (AKMPK9012M) or are undone.</summary>
Public Class ProfileTests
    ''' <summary>
    ''' PAN that J44–J47 write to. J48 and J50 write to ABCPK1234F instead and put it back
    ''' afterwards: J48 deletes the minor it added, and J50 restores the primary PAN in its Finally.
    ''' </summary>
    Private Const Aarav As String = "AKMPK9012M"

    ''' <summary>
    ''' Argument list shared by the by-PAN reads: Admin()'s admin and device keys, then an empty
    ''' Fund, the PAN and an empty Customfund. CallService encodes each value before sending.
    ''' </summary>
    Private Function ByPan(ByVal operation As String, ByVal pan As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat({"Fund", "", "PAN", pan, "Customfund", ""}).ToArray())
    End Function

    <Fact>
    Public Sub J43_ProfileReadsByPanFolioAndName()
        ' Cell without a row index reads row 0. So the PAN and nominee count come from the first
        ' DtData row for this fund and account number.
        Dim profile = CallService("GetProfile", Admin().Concat({"Fund", "117", "Acno", "1170001001"}).ToArray())
        Assert.Equal("ABCPK1234F", Cell(profile, "DtData", "PAN"))
        Assert.Equal("2", Cell(profile, "DtData", "NomineeCount"))
        Assert.Equal("M", Cell(ByPan("GetPersonalDetailsbyPAN", "ABCPK1234F"), "Table1", "Gender"))
        Dim banks = ByPan("GetBankDetailsbyPAN", "ABCPK1234F")
        Assert.Equal("501100220033", Cell(banks, "Table1", "BankAcno"))
        ' Row index 1 reads the second bank row, so this PAN must already hold at least two
        ' accounts in the order the service lists them.
        Assert.Equal("33007788990", Cell(banks, "Table1", "BankAcno", 1))
        ' The nominee check also reads row 1, which needs at least two nominees on this PAN.
        Assert.Equal("Sarojini Kumar", Cell(ByPan("GetNomineeDetailsbyPAN", "ABCPK1234F"), "Table1", "NomName", 1))
        ' This contact lookup goes by a name fragment with an empty Fund, not by PAN.
        Dim contacts = CallService("GetcontactDetails", Admin().Concat({"Fund", "", "InvName", "Meena"}).ToArray())
        Assert.Equal("4 Temple Street", Cell(contacts, "DtData", "Address1"))
    End Sub

    <Fact>
    Public Sub J44_SavedPersonalAndContactDetailsShowInTheNextRead()
        ' invname and dob are sent blank, yet the read below expects a full InvName. The save must
        ' therefore leave stored values in place when a field is blank, not clear them.
        Dim saved = CallService("SavePersonalDetails", Admin().Concat({"pan", Aarav, "fund", "117", "aadharno", "", "invname", "", "dob", "", "Gender", "M", "place", "Chennai", "country", "India", "occupation", "Student", "tokenno", "", "UserId", "", "Customfund", "", "Ri_flg", "Y"}).ToArray())
        Assert.Equal("0", Cell(saved, "Table", "Error_Code"))
        ' CallService encodes this base64 text once more before sending. The read below expects
        ' that encoded form back, not the plain base64.
        Dim photo = Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("photo of Aarav"))
        CallService("profileimage_save", Admin().Concat({"Fund", "", "pan", Aarav, "image", photo}).ToArray())
        Dim personal = ByPan("GetPersonalDetailsbyPAN", Aarav)
        Assert.Equal("Student", Cell(personal, "Table1", "Occupation"))
        Assert.Equal("Aarav Kumar", Cell(personal, "Table1", "InvName"))
        Assert.Equal(CStr(New EncodingDecoding().Encode(photo)), Cell(personal, "Table1", "ProfileImage"))   ' the image is kept as sent
        ' Address is sent blank while email is replaced. The read below expects the stored address
        ' to survive.
        CallService("panbasecommunicationdetails_save", Admin().Concat({"Fund", "", "pan", Aarav, "email", "aarav@example.com", "phone", "9876533333", "address", "", "Customfund", "", "RIFlag", "Y"}).ToArray())
        Dim contact = CallService("panbasecommunicationdetails", Admin().Concat({"Fund", "", "pan", Aarav, "Customfund", "", "Ri_flg", "Y"}).ToArray())
        ' The table key is Dtdata here, not DtData. JavaScriptSerializer builds a case-sensitive
        ' dictionary, so Cell needs the exact case the answer uses.
        Assert.Equal("aarav@example.com", Cell(contact, "Dtdata", "Email"))
        Assert.Equal("12 Lake View Road", Cell(contact, "Dtdata", "Address"))
    End Sub

    <Fact>
    Public Sub J45_BankAccountIsAddedUpdatedAndDeleted()
        ' A blank Slno makes this an add. The serial number returned in DtData is the handle the
        ' update and delete below rely on.
        Dim added = CallService("ProfileSaveBankData", Admin().Concat({"PAN", Aarav, "IFSC", "DRBK0000456", "MICR", "560444003", "BankName", "Deccan Rural Bank", "BankAcNo", "33001112223", "Branchname", "Basavanagudi", "Accounttype", "SB", "BankAdd", "", "Slno", "", "Customfund", ""}).ToArray())
        Dim slno = Cell(added, "DtData", "Slno")
        ' The same account is sent to SaveBankDetails with that Slno and its type changed from SB
        ' to NRO, so this edits the row instead of adding one.
        CallService("SaveBankDetails", Admin().Concat({"Fund", "117", "PAN", Aarav, "IFSC", "DRBK0000456", "MICR", "560444003", "BankName", "Deccan Rural Bank", "BankACNo", "33001112223", "BranchName", "Basavanagudi", "Accounttype", "NRO", "bankadd", "", "SLNO", slno, "Customfund", "", "Cheque", "", "PennydropStatus", "Y", "ChequePath", ""}).ToArray())
        Dim banks = ByPan("GetBankDetailsbyPAN", Aarav)
        ' Row 1 because this PAN already has one account ahead of the added one. The count of 1
        ' after the delete rests on that same existing row.
        Assert.Equal("NRO", Cell(banks, "Table1", "AccountType", 1))
        Dim deleted = CallService("DeleteBankDetails", Admin().Concat({"PAN", Aarav, "Slno", slno, "Customfund", ""}).ToArray())
        Assert.Equal("0", Cell(deleted, "Dtinformation", "Error_Code"))
        ' Table1 deserializes as an array, so ICollection.Count gives its number of rows.
        Assert.Equal(1, CType(ByPan("GetBankDetailsbyPAN", Aarav)("Table1"), ICollection).Count)
    End Sub

    <Fact>
    Public Sub J46_NomineeIsAddedAndDeleted()
        ' Addnominee answers a row prefilled from the investor's stored details. Its NomAddress is
        ' passed straight into the save below.
        Dim start = CallService("Addnominee", Admin().Concat({"Fund", "117", "PAN", Aarav, "CustomFund", ""}).ToArray())
        Assert.Equal("12 Lake View Road", Cell(start, "Table1", "NomAddress"))
        Dim saved = CallService("SaveNomineeDetails", Admin().Concat({"Fund", "117", "PAN", Aarav, "NomName", "Lakshmi Kumar", "NomRelation", "Mother", "NomDOB", "20/09/1986", "NomAdd", Cell(start, "Table1", "NomAddress"), "NomCity", "Chennai", "NomState", "Tamil Nadu", "NomCountry", "India", "NomPIN", "600041", "Slno", "", "Customfund", "", "GuardianPan", "", "GuardianName", ""}).ToArray())
        ' The Slno returned by the save is what DeleteNominee needs to remove this nominee again.
        Dim slno = Cell(saved, "Table1", "Slno")
        Assert.Equal("Lakshmi Kumar", Cell(ByPan("GetNomineeDetailsbyPAN", Aarav), "Table1", "NomName"))
        Dim deleted = CallService("DeleteNominee", Admin().Concat({"PAN", Aarav, "Slno", slno, "Customfund", ""}).ToArray())
        Assert.Equal("0", Cell(deleted, "Dtinformation", "Error_Code"))
        ' Zero rows means this PAN had no nominee before the test, and reruns depend on the delete
        ' succeeding.
        Assert.Equal(0, CType(ByPan("GetNomineeDetailsbyPAN", Aarav)("Table1"), ICollection).Count)
    End Sub

    <Fact>
    Public Sub J47_FatcaDeclarationKeepsEveryField()
        ' Two saves feed one read. ProfileSaveFATCAData stores net worth, its date and similar
        ' fields. SaveFATCADetails then sends those fields blank and adds tax residency and TIN.
        ' The read expects both sets, so blanks in the second save must not overwrite the first.
        CallService("ProfileSaveFATCAData", Admin().Concat({"PAN", Aarav, "AddType", "Residential", "PlaceOfBirth", "Chennai", "CountryOfBirth", "India", "GrossIncome", "Below 1 Lac", "NetWorth", "50000", "NetWorthDate", "2026-03-31", "Occupation", "Student", "PEP", "N", "SourceOfWealth", "Gift", "TaxResidentCountry", "", "TaxPayerIdentificationNumber", "", "IdentificationType", "", "Customfund", ""}).ToArray())
        CallService("SaveFATCADetails", Admin().Concat({"Fund", "117", "PAN", Aarav, "GrossAnnIncome", "", "SourceOfWealth", "", "Networth", "", "NetworthDate", "", "PEP", "", "TaxResidentofanyCountry", "Y", "CountryofTaxResident", "Singapore", "TaxPayerIdentificationNumber", "S1234567D", "IdentificationType", "TIN", "Customfund", "", "Nationality", "Indian", "CountryofBirth", "", "CountryofTaxStatus", "", "TaxId", "", "City", "", "PIN", "", "State", "", "Country", "", "Address", ""}).ToArray())
        Dim fatca = ByPan("GetFATCADetailsbyPAN", Aarav)
        ' Read-back columns differ from the request keys: TaxPayerIdentificationNumber comes back
        ' as TIN and CountryofTaxResident as TaxResidentCountry.
        Assert.Equal("S1234567D", Cell(fatca, "Table1", "TIN"))
        Assert.Equal("2026-03-31", Cell(fatca, "Table1", "NetworthDate"))
        Assert.Equal("Singapore", Cell(fatca, "Table1", "TaxResidentCountry"))
    End Sub

    <Fact>
    Public Sub J48_MinorIsSavedListedAndDeleted()
        ' A blank slno adds a new minor under the guardian PAN.
        Dim saved = CallService("Minordata", Admin().Concat({"pan", "ABCPK1234F", "name", "Kavya Kumar", "dob", "05/11/2021", "foliocreatdt", "", "gender", "F", "slno", "", "Customfund", ""}).ToArray())
        Assert.Equal("0", Cell(saved, "Dtinformation", "Error_Code"))
        Dim minors = CallService("MinordetailsbyPAN", Admin().Concat({"pan", "ABCPK1234F", "Customfund", ""}).ToArray())
        ' Row 2 means two minors are listed before the one just added.
        Assert.Equal("Kavya Kumar", Cell(minors, "DtData", "MinorName", 2))
        ' This is the same listing with Admin("nobody"). Only the admin user differs, and the
        ' answer is code 101 instead of rows.
        Assert.Equal("101", Cell(CallService("MinordetailsbyPAN", Admin("nobody").Concat({"pan", "ABCPK1234F", "Customfund", ""}).ToArray()), "Dtinformation", "Error_Code"))
        ' The slno of row 2 is taken from the listing, so the delete removes exactly the minor
        ' just added.
        Dim deleted = CallService("MinorDelete", Admin().Concat({"pan", "ABCPK1234F", "slno", Cell(minors, "DtData", "Slno", 2)}).ToArray())
        Assert.Equal("0", Cell(deleted, "Dtinformation", "Error_Code"))
        ' The delete answers with the remaining minors: two, after removing the third.
        Assert.Equal(2, CType(deleted("DtData"), ICollection).Count)
        ' The guardian PAN of a folio is looked up by fund and account number, independent of the
        ' add and delete above.
        Dim guardian = CallService("GetGuardianPanByFolio", Admin().Concat({"Fund", "117", "Acno", "1170001003"}).ToArray())
        Assert.Equal("ABCPK1234F", Cell(guardian, "Dtdata", "GuardianPan"))
    End Sub

    <Fact>
    Public Sub J49_CompletenessCountsTheFilledParts()
        ' Cell turns every value into text with ToString, so the percentage must come back exactly
        ' as "60".
        Assert.Equal("60", Cell(CallService("Profilepercentage", Admin().Concat({"Fund", "", "UserID", "meena.iyer"}).ToArray()), "Dtdata", "Percentage"))
        ' This percentage sits in Dtinformation, unlike the Dtdata table Profilepercentage answers
        ' with.
        Dim kyc = CallService("KycProfilePercentage", Admin().Concat({"UserId", "ravi.kumar", "Flag", "K", "Pan", "", "Customfund", ""}).ToArray())
        Assert.Equal("100", Cell(kyc, "Dtinformation", "Percentage"))
        ' The folio checked here has no nominee, and the answer reports both the nominee part and
        ' the whole profile as N.
        Dim status = CallService("Checkprofilecompletion", Admin().Concat({"pan", "ABCPI5678K", "customfund", "", "acno", "1170001002", "profilefolioflag", "F", "requid", "r1", "reqsource", "APP"}).ToArray())
        Assert.Equal("N", Cell(status, "Table1", "Nominee"))
        Assert.Equal("N", Cell(status, "Table1", "ProfileComplete"))
    End Sub

    <Fact>
    Public Sub J50_PrimaryPanIsChosenAmongTheLoginsPans()
        ' The Finally restores ABCPK1234F as primary even when an assertion fails, so later tests
        ' see the original primary PAN.
        Try
            Dim updated = CallService("PrimaryPANUpdate", Admin().Concat({"PAN", Aarav, "Userid", "ravi.kumar", "Customfund", ""}).ToArray())
            Assert.Equal("0", Cell(updated, "Dtinformation", "Error_Code"))
            ' The login id goes in the pan key while Userid stays blank. The answer lists that
            ' login's PANs with the primary one in row 0.
            Dim pans = CallService("GetPrimaryPan", Admin().Concat({"Userid", "", "fund", "", "pan", "ravi.kumar"}).ToArray())
            Assert.Equal(Aarav, Cell(pans, "Table1", "PAN"))
            Assert.Equal("Y", Cell(pans, "Table1", "PrimaryFlag"))
            ' The former primary PAN moves to row 1 once another PAN is primary.
            Assert.Equal("ABCPK1234F", Cell(pans, "Table1", "PAN", 1))
        Finally
            CallService("PrimaryPANUpdate", Admin().Concat({"PAN", "ABCPK1234F", "Userid", "ravi.kumar", "Customfund", ""}).ToArray())
        End Try
    End Sub

    <Fact>
    Public Sub MistakesAnswerWithTheirErrorCode()
        ' An empty PAN answers Error_Code 1 in table Table, while the other failures below answer
        ' in Dtinformation.
        Assert.Equal("1", Cell(ByPan("GetPersonalDetailsbyPAN", ""), "Table", "Error_Code"))
        ' Built by hand instead of with Admin() so that IMEI can be empty. The other values match
        ' Admin()'s.
        Dim noImei = CallService("GetProfile", {"Adminusername", AdminUser, "Adminpassword", AdminPassword, "IMEI", "", "OS", "ANDROID", "APKVer", "17", "Fund", "117", "Acno", "1170001001"})
        Assert.Equal("104", Cell(noImei, "Dtinformation", "Error_Code"))
        ' Slno 1 under this PAN must answer code 1. The test relies on that serial not being one
        ' of this PAN's accounts.
        Dim otherPansAccount = CallService("DeleteBankDetails", Admin().Concat({"PAN", Aarav, "Slno", "1", "Customfund", ""}).ToArray())
        Assert.Equal("1", Cell(otherPansAccount, "Dtinformation", "Error_Code"))
        ' Same call as J48 but with a blank name, which must be refused.
        Dim noName = CallService("Minordata", Admin().Concat({"pan", "ABCPK1234F", "name", "", "dob", "", "foliocreatdt", "", "gender", "F", "slno", "", "Customfund", ""}).ToArray())
        Assert.Equal("1", Cell(noName, "Dtinformation", "Error_Code"))
        ' A PAN not linked to the login cannot become primary, and the refusal leaves the primary
        ' PAN unchanged.
        Dim notLinked = CallService("PrimaryPANUpdate", Admin().Concat({"PAN", "ABCPI5678K", "Userid", "ravi.kumar", "Customfund", ""}).ToArray())
        Assert.Equal("1", Cell(notLinked, "Dtinformation", "Error_Code"))
    End Sub

End Class
