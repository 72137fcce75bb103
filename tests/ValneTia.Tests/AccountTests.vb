Imports Xunit

''' <summary>J03-J05: passwords, registration, verification links.</summary>
Public Class AccountTests

    Private Shared Function Login(ByVal user As String, ByVal password As String, Optional ByVal customFund As String = "") As String
        Dim answer = CallService("GetUserLoginnew_v17", Admin().Concat({"username", user, "password", password, "ReqBy", "I", "LoginMode", "N", "Token", "t", "CustomFund", customFund}).ToArray())
        Return Cell(answer, "Dtinformation", "Error_Code")
    End Function

    <Fact>
    Public Sub ChangedResetAndFirstSetPasswordsAreTheOnesTheNextLoginTakes()
        Dim change = CallService("GetChangePassword", Admin().Concat({"Userid", "arjun.nair", "newPassword", "Arjun#2027", "oldpassword", "Arjun@2026", "ReqBy", "I", "ModuleName", "", "CustomFund", ""}).ToArray())
        Assert.Equal("0", Cell(change, "Dtinformation", "Error_Code"))
        Assert.Equal("0", Login("arjun.nair", "Arjun#2027"))
        Assert.Equal("1", Login("arjun.nair", "Arjun@2026"))

        Dim reset = CallService("ResetPassword", Admin().Concat({"Userid", "arjun.nair", "newPassword", "Arjun$2028", "oldpassword", "", "ReqBy", "I", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("0", Cell(reset, "Dtinformation", "Error_Code"))
        Assert.Equal("0", Login("arjun.nair", "Arjun$2028"))

        Dim first = CallService("FirstUpdatePassword", Admin().Concat({"Fund", "117", "UserId", "kiran.rao", "Pwd", "Kiran!2029", "ModuleName", "", "CustomFund", "117"}).ToArray())
        Assert.Equal("0", Cell(first, "Dtinformation", "Error_Code"))
        Assert.Equal("0", Login("kiran.rao", "Kiran!2029", "117"))
    End Sub

    <Fact>
    Public Sub PasswordResetRefusesAnEmptyUserId()
        Dim empty = CallService("ResetPassword", Admin().Concat({"Userid", "", "newPassword", "x", "oldpassword", "", "ReqBy", "I", "modulename", "", "customfund", ""}).ToArray())
        Assert.Equal("130", Cell(empty, "Dtinformation", "Error_Code"))
    End Sub

End Class
