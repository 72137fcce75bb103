Imports Xunit

''' <summary>J06, J07: transaction OTPs and e-mail / mobile verification OTPs.</summary>
Public Class OtpTests

    ''' <summary>
    ''' The SMS queued most recently, found by the highest Slno. This throws if the log is empty.
    ''' </summary>
    Private Shared Function LastSms() As DataRow
        Return StandInRows("SELECT MobileNo, OtpNo, Msg FROM sms_log ORDER BY Slno DESC LIMIT 1").Rows(0)
    End Function

    <Fact>
    Public Sub TransactionOtpIsQueuedAsSmsAndMailedToTheFolioAddress()
        ' Mails already received are counted first, so only this test's mails are checked at the
        ' end.
        Dim before As Integer = MailReceived().Length
        ' The caller supplies the OTP pin, and the queued SMS must carry that same pin.
        Dim otp = CallService("GenerateOTP", Admin().Concat({"Fund", "117", "Folio", "1170001002", "OtpPin", "482913", "MobileNo", "9876500002", "TranType", "R", "pan", "ABCPI5678K", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("0", Cell(otp, "Dtinformation", "Error_Code"))
        Assert.Equal("482913", LastSms()("OtpNo"))
        ' The KTrack variant refuses a folio that fund 117 does not have, with Error_Code "1".
        Dim unknown = CallService("KTrack_GenerateOTP", Admin().Concat({"Fund", "117", "Folio", "1179999999", "OtpPin", "1", "MobileNo", "9876500002", "TranType", "R", "pan", "", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))

        ' Custom-fund wording reaches the mail of the redemption and switch OTPs.
        CallService("GenerateOTP_New", Admin().Concat({"Fund", "117", "Folio", "1170001002", "OtpPin", "551200", "MobileNo", "9876500002", "TranType", "R", "Amount", "2500", "pan", "ABCPI5678K", "modulename", "DORVIMEX", "customfund", "117"}).ToArray())
        ' The SMS text is built from the amount, fund and folio of the call above.
        Assert.Contains("Rs.2500 under Fund 117 for folio 1170001002", CStr(LastSms()("Msg")))
        ' Mobile is empty and Email is given, so this switch OTP is aimed at the mail address.
        Dim multi = CallService("MultiRed_Otp", Admin().Concat({"Fund", "117", "TrType", "S", "Folio", "1170001002", "Ihno", "0", "Amount", "3000", "Mobile", "", "MsgTrType", "Switch", "OtpPin", "909091", "ModuleName", "DORVIMEX", "Scheme", "TS", "Email", "meena.iyer@example.com", "customfund", "117"}).ToArray())
        Assert.Equal("0", Cell(multi, "Dtinformation", "Error_Code"))
        ' This OTP is requested by PAN with no folio, and the SMS log must show the new pin.
        Dim byPan = CallService("GenerateOTP_PAN", Admin().Concat({"Fund", "117", "OtpPin", "661100", "MobileNo", "9876500002", "TranType", "P", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("0", Cell(byPan, "Dtinformation", "Error_Code"))
        Assert.Equal("661100", LastSms()("OtpNo"))
        ' CommMod "E" with an empty MobileNo asks for the OTP by mail only, so the SMS log is not
        ' checked here.
        Dim byMail = CallService("GenerateOTP_EmailOrMob", Admin().Concat({"OtpPin", "112234", "MobileNo", "", "Email", "meena.iyer@example.com", "TranType", "P", "Pan", "ABCPI5678K", "Fund", "117", "CommMod", "E", "modulename", "", "customfund", "", "Validatepan", "N"}).ToArray())
        Assert.Equal("0", Cell(byMail, "Dtinformation", "Error_Code"))

        Dim mails As String() = MailReceived().Skip(before).ToArray()
        ' Four new mails are expected, all to the folio's address. The first and last carry their
        ' own pins, and the middle two carry the custom-fund subject.
        Assert.Equal(4, mails.Length)
        Assert.All(mails, Sub(m) Assert.Contains("To: meena.iyer@example.com", m))
        Assert.Contains("482913", mails(0))
        Assert.Contains("Subject: Taltevia Asset Mutual Fund OTP", mails(1))
        Assert.Contains("Subject: Taltevia Asset Mutual Fund OTP", mails(2))
        Assert.Contains("112234", mails(3))
    End Sub

    <Fact>
    Public Sub VerificationOtpIsKeptForTheNewAddressAndMailedThere()
        Dim before As Integer = MailReceived().Length
        ' For an address not yet in use, the OTP is stored in email_otp under that address, sent
        ' by SMS to the given mobile, and Flg is "Y".
        Dim sent = CallService("GetemailOtp_New", Admin().Concat({"email", "new.person@example.com", "otp", "456789", "modulename", "KARVYMFS", "customfund", "", "mobile", "9876500009"}).ToArray())
        Assert.Equal("Y", Cell(sent, "DtData", "Flg"))
        Assert.Equal("456789", StandInRows("SELECT Otp FROM email_otp WHERE Email = 'new.person@example.com'").Rows(0)("Otp"))
        Assert.Equal("456789", LastSms()("OtpNo"))
        ' An address that already belongs to a user is refused. The error is read with the key
        ' spelled "Error_code".
        Dim taken = CallService("GetemailOtp_New", Admin().Concat({"email", "ravi.kumar@example.com", "otp", "1", "modulename", "", "customfund", "", "mobile", ""}).ToArray())
        Assert.Equal("1", Cell(taken, "Dtinformation", "Error_code"))

        Dim plain = CallService("GetemailOtp", Admin().Concat({"email", "new.person@example.com", "otp", "345678", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("0", Cell(plain, "Dtinformation", "Error_Code"))
        Dim viaMail = CallService("Sentotpviamail", Admin().Concat({"OTP", "567890", "MailId", "new.person@example.com", "modulename", "DORVIMEX", "customfund", "117"}).ToArray())
        Assert.Equal("0", Cell(viaMail, "Dtinformation", "Error_Code"))
        CallService("SendOTP_EmailandMob", Admin().Concat({"Email", "new.person@example.com", "Mobile", "9876500009", "OTP", "678901", "CustomFund", "", "ModuleName", "", "UserId", "", "AutoRead", "N"}).ToArray())
        Assert.Equal("678901", LastSms()("OtpNo"))

        Dim mails As String() = MailReceived().Skip(before).ToArray()
        ' Every new mail must go to the new address, so the refused call mailed nothing. The four
        ' pins arrive in call order.
        Assert.Equal(4, mails.Length)
        Assert.All(mails, Sub(m) Assert.Contains("To: new.person@example.com", m))
        Assert.Contains("456789", mails(0))
        Assert.Contains("345678", mails(1))
        Assert.Contains("567890", mails(2))
        Assert.Contains("678901", mails(3))
    End Sub

End Class
