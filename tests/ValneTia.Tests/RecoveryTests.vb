Imports Xunit

''' <summary>J02: recover the user id, a password (the app's OTP) or the online PIN by mail.</summary>
Public Class RecoveryTests

    <Fact>
    Public Sub RecoveryMailsReachTheInvestorAndAnUnknownAddressGetsNone()
        ' MailReceived returns every message since the program started. Counting first lets the
        ' checks below look only at this test's mails.
        Dim before As Integer = MailReceived().Length
        Dim unknown = CallService("GetForgotUsername", Admin().Concat({"Emailid", "nobody@example.com", "ReqBy", "I", "ModuleName", "", "CustomFund", ""}).ToArray())
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))
        ' An unknown address must add no message.
        Assert.Equal(before, MailReceived().Length)

        Dim userId = CallService("GetForgotUsername", Admin().Concat({"Emailid", "meena.iyer@example.com", "ReqBy", "I", "ModuleName", "", "CustomFund", ""}).ToArray())
        Assert.Equal("0", Cell(userId, "Dtinformation", "Error_Code"))
        ' The OTP is supplied by the caller and is expected verbatim in the second mail.
        Dim otp = CallService("GetForgotPassword", Admin().Concat({"Userid", "meena.iyer", "emailid", "", "OTP", "551234", "ReqBy", "I", "ModuleName", "", "CustomFund", ""}).ToArray())
        Assert.Equal("0", Cell(otp, "Dtinformation", "Error_Code"))
        Dim pin = CallService("GetOnlinePIN", Admin().Concat({"Userid", "meena.iyer", "pan", "ABCPI5678K", "mobile", "9876500002", "relation", "SELF"}).ToArray())
        Assert.Equal("0", Cell(pin, "Dtinformation", "Error_Code"))

        ' MailReceived orders by file name. Skip(before) then yields the new mails as user id, OTP
        ' and PIN, provided file names sort in send order.
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Equal(3, mails.Length)
        Assert.All(mails, Sub(m) Assert.Contains("To: meena.iyer@example.com", m))
        Assert.Contains("Forgot User ID", mails(0))
        Assert.Contains("meena.iyer </td>", mails(0))
        Assert.Contains("551234", mails(1))
        Assert.Contains("application/pdf", mails(2))
    End Sub

End Class
