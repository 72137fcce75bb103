Imports Xunit

''' <summary>J56-J60: change requests (NCT) for e-mail / mobile, bank and nominees, e-mandate
''' registration, the visually-impaired flag.</summary>
Public Class ChangeRequestTests

    ''' <summary>
    ''' Saves a mobile change request for one fixed PAN with the old number fixed as well;
    ''' updateFlag decides whether the change reaches the number MobileOnRecord reads.
    ''' </summary>
    Private Function ChangeMobile(ByVal mobile As String, ByVal updateFlag As String) As Dictionary(Of String, Object)
        Return CallService("SaveNCTEmailData", Admin().Concat({"Pan", "ABCPI5678K", "Email", "", "Mobile", mobile, "Paramtype", "M", "Old_Mobile", "9876500002", "UpdateFlag", updateFlag}).ToArray())
    End Function

    ''' <summary>
    ''' Reads the mobile currently on record for the same PAN; the value comes from Dtinformation,
    ''' not DtData.
    ''' </summary>
    Private Function MobileOnRecord() As String
        Return Cell(CallService("GetNCTMobilebyEmail", Admin().Concat({"Pan", "ABCPI5678K", "ParamType", "M", "UpdateFlag", "N"}).ToArray()), "Dtinformation", "Value")
    End Function

    <Fact>
    Public Sub AMobileChangeWithTheUpdateFlagShowsInTheNextReadAndWithoutItOnlyIsRecorded()
        ' With flag "N" the request succeeds, but the next read still shows the original number,
        ' so the change is only recorded.
        Assert.Equal("0", Cell(ChangeMobile("9876511111", "N"), "Dtinformation", "Error_Code"))
        Assert.Equal("9876500002", MobileOnRecord())
        ' The "Y" change is undone in Finally by a "Y" request back to the original number, so
        ' tests that rely on that number still see it if an assert here fails.
        Try
            Assert.Equal("0", Cell(ChangeMobile("9876522222", "Y"), "Dtinformation", "Error_Code"))
            Assert.Equal("9876522222", MobileOnRecord())
        Finally
            ChangeMobile("9876500002", "Y")
        End Try
        ' An empty PAN is refused with "1".
        Dim noPan = CallService("GetNCTMobilebyEmail", Admin().Concat({"Pan", "", "ParamType", "M", "UpdateFlag", "N"}).ToArray())
        Assert.Equal("1", Cell(noPan, "Dtinformation", "Error_Code"))
    End Sub

    ''' <summary>
    ''' The bank change is sent as one XML string in the params pair, with the PAN fixed and the
    ''' folio, bank account and IFSC placed into its elements.
    ''' </summary>
    Private Function ChangeBank(ByVal acno As String, ByVal bankAcno As String, ByVal ifsc As String) As Dictionary(Of String, Object)
        Return CallService("SaveChangeBankDetails", Admin().Concat({"params", "<BankDetails><Pan>ABCPI5678K</Pan><Acno>" & acno & "</Acno><BankName>Bank</BankName><BankAcno>" & bankAcno & "</BankAcno><IFSC>" & ifsc & "</IFSC></BankDetails>"}).ToArray())
    End Function

    <Fact>
    Public Sub ABankChangeIsFoundByItsNewAccountAndAnUnknownFolioIsRefused()
        Try
            Assert.Equal("0", Cell(ChangeBank("1170001002", "778899001122", "ICBK0000123"), "Dtinformation", "Error_Code"))
            ' GetEmailMobile finds the folio by the new bank account number, which is why the
            ' restore in Finally runs only after this look-up.
            Dim found = CallService("GetEmailMobile", Admin().Concat({"Pan", "ABCPI5678K", "BankAcnoifsccode", "778899001122"}).ToArray())
            Assert.Equal("1170001002", Cell(found, "DtData", "Acno"))
        Finally
            ' Restores the folio's original account and IFSC so later bank checks still match.
            ChangeBank("1170001002", "33004455667", "DRBK0000456")
        End Try
        ' A folio that is not on record is refused with "1".
        Assert.Equal("1", Cell(ChangeBank("1170009999", "1", "ICBK0000123"), "Dtinformation", "Error_Code"))
        Dim correction = CallService("SaveNctBankCorrection", Admin().Concat({"Pan", "ABCPI5678K", "Bank", "Deccan Rural Bank 33004455667", "DistFlag", "I", "Entby", "meena.iyer"}).ToArray())
        ' The correction returns the Bank text unchanged.
        Assert.Equal("Deccan Rural Bank 33004455667", Cell(correction, "DtData", "Bank"))
    End Sub

    ''' <summary>
    ''' The first share is fixed at 70, so secondShare decides the total: "20" gives 90 and is
    ''' refused, "30" gives 100 and is saved.
    ''' </summary>
    Private Function SaveNominees(ByVal secondShare As String) As Dictionary(Of String, Object)
        Return CallService("NCTNomineeSave", Admin().Concat({"fund", "117", "acno", "1170001002", "pan", "ABCPI5678K", "nomname", "Arun Iyer", "nomrelation", "Brother", "nomper", "70",
                                                            "nom2name", "Uma Iyer", "nom2relation", "Sister", "nom2per", secondShare, "primaryflag1", "Y"}).ToArray())
    End Function

    <Fact>
    Public Sub NomineesAreSavedWhenTheSharesMakeAHundredAndDeletedOneByOne()
        Assert.Equal("1", Cell(SaveNominees("20"), "Dtinformation", "Error_Code"))
        Dim saved = SaveNominees("30")
        ' Row 1 of the saved rows is the second nominee.
        Assert.Equal("Uma Iyer", Cell(saved, "DtData", "NomName", 1))

        Dim listed = CallService("Ktrack_GetNCTNomineeDetails", Admin().Concat({"pan", "ABCPI5678K"}).ToArray())
        ' The listing comes back under Table1 rather than DtData, with one row per nominee.
        Assert.Equal(2, CType(listed("Table1"), ArrayList).Count)
        ' Delete takes the Slno from row 0 of the save answer together with the first nominee's
        ' name; the answer lists what remains, a single row for the second nominee.
        Dim deleted = CallService("NCTNomineeDelete", Admin().Concat({"fund", "117", "acno", "1170001002", "pan", "ABCPI5678K", "name", "Arun Iyer", "type", "N", "slno", Cell(saved, "DtData", "Slno")}).ToArray())
        Assert.Equal("Uma Iyer", Cell(deleted, "DtData", "NomName"))
        Assert.Equal(1, CType(deleted("DtData"), ArrayList).Count)
    End Sub

    <Fact>
    Public Sub AnEMandateMailsTheInvestorALinkToTheMandatePageAndRecordsTheSms()
        ' New mail is counted from here so only the mandate's mails are checked.
        Dim before As Integer = MailReceived().Length
        Dim values = {"fund", "117", "name", "Meena Iyer", "email", "meena.iyer@example.com", "contact", "9876500002", "bank_code", "DRBK", "bank_acno", "33004455667",
                      "bank_ifsc", "DRBK0000456", "userid", "meena.iyer", "pan", "ABCPI5678K", "txnamount", "10000", "startdate", "2027-01-01", "enddate", "2030-12-31",
                      "siamount", "10000", "InvDistFlag", "M", "arncode", "ARN-67890", "modulename", "ENACH", "requid", "meena.iyer", "reqsource", "APP", "branch", "BLR",
                      "customfund", "117", "acno", "1170001002", "frequency", "M", "BankName", "Deccan Rural Bank"}
        ' Values go through AdminLower, whose keys match this call's lower-case spellings.
        Dim made = CallService("enachregdbilldesk", AdminLower().Concat(values).ToArray())
        Dim ihno As String = Cell(made, "DtData", "en_ihno")
        ' The expected link is the mandate page address with the encoded en_ihno as qparam; the
        ' mail, the SMS log and the mandate look-up below are all checked against it.
        Dim link As String = "http://127.0.0.1:8080/ShowEnachdata_Common.aspx?qparam=" & CStr(New EncodingDecoding().Encode(ihno))

        ' Mails are compared through MailText, and the order is fixed: the investor's mail first,
        ' then the distributor's.
        Dim mails As String() = MailReceived().Skip(before).Select(AddressOf MailText).ToArray()
        Assert.Contains("To: meena.iyer@example.com", mails(0))
        Assert.Contains(link, mails(0))
        Assert.Contains("To: care@kaveriwealth.example", mails(1))
        ' Exactly one sms_log row for the investor's mobile must contain the same link.
        Assert.Equal(1, StandInRows("SELECT * FROM sms_log WHERE MobileNo = '9876500002' AND Msg LIKE '%" & link & "%'").Rows.Count)
        Dim mandates = CallService("GetBankManadateFunds", Admin().Concat({"Fund", "117", "ARN", "", "Pan", "ABCPI5678K", "BankAcNo", "33004455667"}).ToArray())
        ' The mandate found by fund, PAN and bank account carries the en_ihno as its reference
        ' number.
        Assert.Equal(ihno, Cell(mandates, "DtData", "MandateRefNo"))

        ' Blanking only the PAN value through Select keeps every pair in place; note the error key
        ' is read here as "Error_code".
        Dim noPan = CallService("enachregdbilldesk", AdminLower().Concat(values.Select(Function(v) If(v = "ABCPI5678K", "", v))).ToArray())
        Assert.Equal("1", Cell(noPan, "Dtinformation", "Error_code"))
    End Sub

    <Fact>
    Public Sub TheVisuallyImpairedFlagShowsOnTheFolioAndAnUnknownFolioIsRefused()
        ' The lambda rereads the folio on every call, so it shows the flag before and after the
        ' save.
        Dim flag = Function() Cell(CallService("GetFolioDetailsByFund", Admin().Concat({"Fund", "120", "Folio", "1200002002"}).ToArray()), "DtData", "VisuallyImpaired")
        Assert.Equal("N", flag())
        Assert.Equal("0", Cell(CallService("Visualimpaire_Save", Admin().Concat({"Fund", "120", "Folio", "1200002002"}).ToArray()), "Dtinformation", "Error_Code"))
        Assert.Equal("Y", flag())
        ' An empty folio is refused with "1".
        Assert.Equal("1", Cell(CallService("Visualimpaire_Save", Admin().Concat({"Fund", "117", "Folio", ""}).ToArray()), "Dtinformation", "Error_Code"))
    End Sub

End Class
