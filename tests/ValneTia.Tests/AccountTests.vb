Imports Xunit

''' <summary>J03-J05: passwords, registration, verification links.</summary>
Public Class AccountTests

    ''' <summary>
    ''' Sends the login call with fixed request fields and returns only its error code, so callers
    ''' compare against "0" for accepted and "1" for refused credentials; customFund is empty unless
    ''' the account is tied to a custom fund.
    ''' </summary>
    Private Shared Function Login(ByVal user As String, ByVal password As String, Optional ByVal customFund As String = "") As String
        Dim answer = CallService("GetUserLoginnew_v17", Admin().Concat({"username", user, "password", password, "ReqBy", "I", "LoginMode", "N", "Token", "t", "CustomFund", customFund}).ToArray())
        Return Cell(answer, "Dtinformation", "Error_Code")
    End Function

    ''' <summary>
    ''' The three password paths run in sequence on shared accounts: the change must succeed before
    ''' the new password logs in and the old one is refused, and the reset then replaces the changed
    ''' password, so reordering the steps breaks the later logins.
    ''' </summary>
    <Fact>
    Public Sub ChangedResetAndFirstSetPasswordsAreTheOnesTheNextLoginTakes()
        Dim change = CallService("GetChangePassword", Admin().Concat({"Userid", "arjun.nair", "newPassword", "Arjun#2027", "oldpassword", "Arjun@2026", "ReqBy", "I", "ModuleName", "", "CustomFund", ""}).ToArray())
        Assert.Equal("0", Cell(change, "Dtinformation", "Error_Code"))
        Assert.Equal("0", Login("arjun.nair", "Arjun#2027"))
        Assert.Equal("1", Login("arjun.nair", "Arjun@2026"))

        ' The reset is sent with an empty oldpassword, unlike the change above, and still
        ' succeeds, so it does not need the current password.
        Dim reset = CallService("ResetPassword", Admin().Concat({"Userid", "arjun.nair", "newPassword", "Arjun$2028", "oldpassword", "", "ReqBy", "I", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("0", Cell(reset, "Dtinformation", "Error_Code"))
        Assert.Equal("0", Login("arjun.nair", "Arjun$2028"))

        ' The first-set call targets a different account in fund 117, and the login that follows
        ' must pass "117" as CustomFund, matching the Fund and CustomFund sent here.
        Dim first = CallService("FirstUpdatePassword", Admin().Concat({"Fund", "117", "UserId", "kiran.rao", "Pwd", "Kiran!2029", "ModuleName", "", "CustomFund", "117"}).ToArray())
        Assert.Equal("0", Cell(first, "Dtinformation", "Error_Code"))
        Assert.Equal("0", Login("kiran.rao", "Kiran!2029", "117"))
    End Sub

    ''' <summary>
    ''' An empty Userid is answered with error code 130 rather than the "1" seen for other refusals,
    ''' so the assert pins that exact code.
    ''' </summary>
    <Fact>
    Public Sub PasswordResetRefusesAnEmptyUserId()
        Dim empty = CallService("ResetPassword", Admin().Concat({"Userid", "", "newPassword", "x", "oldpassword", "", "ReqBy", "I", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("130", Cell(empty, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub RegistrationsMailTheInvestorAndLaterCallsSeeTheAccount()
        ' The mail count is taken before the calls and only the mails added after it are checked,
        ' so mail left by earlier tests does not affect the assertions.
        Dim before As Integer = MailReceived().Length
        Dim reg = CallService("RegisterUser_Viaemailotp", Admin().Concat({"Fname", "Suresh", "Lname", "Menon", "MailId", "suresh.menon@example.com", "Hintqstn", "", "HintAns", "", "dob", "02/11/1979", "mobile", "9876500005", "userid", "suresh.menon", "pwd", "Suresh@1", "pan", "ABCPM9753N", "ModuleName", ""}).ToArray())
        Assert.Equal("0", Cell(reg, "Dtinformation", "Error_Code"))
        ' This registration is expected to be refused with "1"; the three registration calls
        ' together must add exactly two mails.
        Dim noFolio = CallService("RegisterUser_Viaemailotp", Admin().Concat({"Fname", "A", "Lname", "B", "MailId", "a.b@example.com", "Hintqstn", "", "HintAns", "", "dob", "", "mobile", "", "userid", "a.b", "pwd", "x", "pan", "ZZZPZ0000Z", "ModuleName", ""}).ToArray())
        Assert.Equal("1", Cell(noFolio, "Dtinformation", "Error_Code"))
        ' The _New variant is checked by the CustomFund it returns in Dtdata rather than by its
        ' error code.
        Dim regNew = CallService("RegisterUser_Viaemailotp_New", Admin().Concat({"Fname", "Lata", "Lname", "Shah", "MailId", "lata.shah@example.com", "Hintqstn", "", "HintAns", "", "dob", "", "mobile", "9876500006", "userid", "lata.shah", "pwd", "Lata@1", "pan", "ABCPS1111Q", "ModuleName", "DORVIMEX", "customfund", "117"}).ToArray())
        Assert.Equal("117", Cell(regNew, "Dtdata", "CustomFund"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Equal(2, mails.Length)
        ' The first new mail goes to the first registrant and carries a PDF part; the second is
        ' matched on its acknowledgment subject line.
        Assert.Contains("To: suresh.menon@example.com", mails(0))
        Assert.Contains("application/pdf", mails(0))
        Assert.Contains("Subject: Taltevia Asset Mutual Fund -  Registration Acknowledgment", mails(1))
        ' This lambda repeats the Login helper's fields with an empty CustomFund; it proves each
        ' new account logs in with the password it was registered with.
        Dim login = Function(user As String, password As String) Cell(CallService("GetUserLoginnew_v17", Admin().Concat({"username", user, "password", password, "ReqBy", "I", "LoginMode", "N", "Token", "t", "CustomFund", ""}).ToArray()), "Dtinformation", "Error_Code")
        Assert.Equal("0", login("suresh.menon", "Suresh@1"))   ' each account logs in with the password it was registered with
        Assert.Equal("0", login("lata.shah", "Lata@1"))

        ' Linking the first registered account to custom fund 117 depends on that registration
        ' having succeeded above.
        Dim fund = CallService("Ktrack_registration_Customfund", Admin().Concat({"UserId", "suresh.menon", "CustomFund", "117"}).ToArray())
        Assert.Equal("117", Cell(fund, "DtData", "CustomFund"))
        Dim codec As New EncodingDecoding
        ' Userid and Acceptflag are sent through EncodingDecoding.Encode, yet the returned
        ' AcceptFlag is compared in plain form, so the service answers with the decoded value.
        Dim migrate = CallService("UserMigrationSave", Admin().Concat({"Fund", "117", "Userid", codec.Encode("suresh.menon"), "Acceptflag", codec.Encode("Y")}).ToArray())
        Assert.Equal("Y", Cell(migrate, "DtData", "AcceptFlag"))
        Dim mail = CallService("Getemailassociate", Admin().Concat({"userid", "suresh.menon", "email", "s.menon@example.com"}).ToArray())
        Assert.Equal("s.menon@example.com", Cell(mail, "DtData", "Email"))
        ' A second association for the same user uses an address the test expects to be held
        ' already, and it is refused with "1".
        Dim taken = CallService("Getemailassociate", Admin().Concat({"userid", "suresh.menon", "email", "ravi.kumar@example.com"}).ToArray())
        Assert.Equal("1", Cell(taken, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub VerificationMailCarriesItsReferenceAndTheLinkMarksItVerified()
        Dim before As Integer = MailReceived().Length
        Dim codec As New EncodingDecoding
        ' Pairs are built directly here rather than through Admin(), with only the two credential
        ' keys ahead of the request fields.
        Dim sent = CallService("Ktrack_sentmail", {"Adminusername", AdminUser, "Adminpassword", AdminPassword, "fund", "117", "refno", "VR1002", "mobile", "9876500002", "email", "meena.iyer@example.com"})
        Assert.Equal("Y", Cell(sent, "DtData", "mailstatus"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Single(mails)
        Assert.Contains("To: meena.iyer@example.com", mails(0))
        ' The mail must contain the encoded reference followed directly by a quote, so Refno has
        ' to be the last parameter of the quoted link.
        Assert.Contains("Refno=" & codec.Encode("VR1002") & "'", mails(0))

        Dim verified = CallService("KtrackMobilevarification", {"Adminusername", AdminUser, "Adminpassword", AdminPassword, "Fund", "117", "Refid", "VR1002"})
        Assert.Equal("Y", Cell(verified, "DtData", "Verified"))
        ' Verification is keyed by fund plus reference: the same reference under fund 120 is
        ' unknown and returns "1".
        Dim unknown = CallService("KtrackMobilevarification", {"Adminusername", AdminUser, "Adminpassword", AdminPassword, "Fund", "120", "Refid", "VR1002"})
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))
    End Sub

End Class
