Imports System.Web.Script.Serialization
Imports Xunit

''' <summary>J78–J82: the KTrack Go branch desk, the tamper-proof string operations and the test operations.</summary>
Public Class KtrackGoTests

    Private Shared ReadOnly Codec As New EncodingDecoding

    Private Shared Function Ask(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat(namesAndValues).ToArray())
    End Function

    ''' <summary>The admin and device keys encoded, then the operation's own values as they are.</summary>
    Private Shared Function AskAsIs(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Object
        Dim keys As String() = Admin().Select(Function(v, i) If(i Mod 2 = 0, v, CStr(Codec.Encode(v)))).ToArray()
        Return CallServiceAsIs(operation, keys.Concat(namesAndValues).ToArray())
    End Function

    Private Shared Function Tables(ByVal answer As Object) As Dictionary(Of String, Object)
        Return New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(CStr(answer))
    End Function

    <Fact>
    Public Sub J78_DeskUserLogsInChecksAndChangesThePassword()
        ' The password goes through EncryptString_Ktrackgo before sending. AskAsIs encodes only
        ' the admin pairs, so these operation values reach the service exactly as written here.
        Dim web = Tables(AskAsIs("ValidateLogin_Ktrackgo", "Fund", "117", "usertype", "BR", "tpin", "", "sessionid", "s1", "Ipadd", "10.0.0.5", "Userid", "blr01.desk", "password", Codec.EncryptString_Ktrackgo("Blr#2026")))
        Assert.Equal("Bengaluru desk", Cell(web, "DtData", "UserName"))
        ' IsPasswordmatch_Ktrackgo is given the same encrypted password for the branch, and an
        ' Error_Code of "0" means it matched.
        Assert.Equal("0", Cell(Tables(AskAsIs("IsPasswordmatch_Ktrackgo", "fund", "117", "branch", "BLR01", "password", Codec.EncryptString_Ktrackgo("Blr#2026"), "errno", "0")), "Dtinformation", "Error_Code"))

        ' Ask sends plain values, so the old and new passwords go unencrypted. The change succeeds
        ' with Error_Code "0", and the next step logs in with the new password.
        Dim change = Ask("PasswordUpdate_Ktrackgo", "Fund", "117", "LoginRef", "blr01.desk", "Oldpassword", "Blr#2026", "Newpassword", "Blr#2027", "FromIP", "10.0.0.6", "Errno", "0")
        Assert.Equal("0", Cell(change, "Dtinformation", "Error_Code"))
        ' The pairs are kept in an array so a later step can edit values in place. Index 5 holds
        ' the password value and index 7 holds the TPin value.
        Dim mobile As String() = {"Fund", "117", "UserId", "blr01.desk", "Password", "Blr#2027", "TPin", "5521", "SessoinId", "s2", "IpAddress", "10.0.0.6", "ErrNo", "0"}
        Assert.Equal("0", Cell(Ask("Login_mobile_Ktrackgo", mobile), "Dtinformation", "Error_Code"))
        ' This second change is refused with "1". Its old password is no longer current after the
        ' change above, and its new password and FromIP are also unusual, so the test does not
        ' separate the causes.
        Assert.Equal("1", Cell(Ask("PasswordUpdate_Ktrackgo", "Fund", "117", "LoginRef", "blr01.desk", "Oldpassword", "Blr#2026", "Newpassword", "x", "FromIP", "", "Errno", "0"), "Dtinformation", "Error_Code"))
        ' This puts the original password back, so the test can run again and other logins see the
        ' same account. Its answer is not checked.
        Ask("PasswordUpdate_Ktrackgo", "Fund", "117", "LoginRef", "blr01.desk", "Oldpassword", "Blr#2027", "Newpassword", "Blr#2026", "FromIP", "10.0.0.6", "Errno", "0")
        ' The password slot now holds the restored password, which is valid again. Only the TPin
        ' at index 7 is wrong, so the failed login below can be blamed on the TPin alone.
        mobile(5) = "Blr#2026" : mobile(7) = "0000"
        Assert.Equal("1", Cell(Ask("Login_mobile_Ktrackgo", mobile), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J78_AFailedAdminCheckAnswers130WhateverTheReason()
        ' This calls CallServiceAsIs directly with empty admin names and values, not through Ask.
        ' The admin check fails, and the expected code is 130 even though the login values
        ' themselves are also poor.
        Dim noAdmin = Tables(CallServiceAsIs("ValidateLogin_Ktrackgo", "Adminusername", "", "Adminpassword", "", "IMEI", "", "OS", "", "APKVer", "", "Fund", "117", "Userid", "blr01.desk", "password", "x"))
        Assert.Equal("130", Cell(noAdmin, "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J79_FolioLookUpsWithinAFund()
        Assert.Equal("1170001001", Cell(Ask("PANFolio_Ktrackgo", "Fund", "117", "Branch", "CHN01", "Pan", "ABCPK1234F"), "DtData", "Acno"))
        ' A folio number that does not exist in fund 117 is answered with Error_Code "1".
        Assert.Equal("1", Cell(Ask("ValidAcnoCheck_Ktrackgo", "Fund", "117", "Acno", "1179999999"), "Dtinformation", "Error_Code"))
        Assert.Equal("9876500002", Cell(Ask("Getmobilenobyfolio_Ktrackgo", "Fund", "117", "Acno", "1170001002"), "DtData", "Mobile"))
        ' DtData arrives as a list of rows, so Count is the number of schemes held under this
        ' folio and PAN: two here.
        Assert.Equal(2, Ask("GetSchemes_Ktrackgo", "Fund", "117", "Acno", "1170001001", "Pan", "ABCPK1234F")("DtData").Count)
        ' Cost of acquisition for the folio as of DateVal comes back as exactly one row, and its
        ' CostOfAcquisition is read below.
        Dim cost = Ask("ComputeCost_Acl_Ktrackgo", "Fund", "117", "Acno", "1170001001", "DateVal", "2026-07-01")
        Assert.Equal(1, cost("DtData").Count)
        Assert.Equal("5000", Cell(cost, "DtData", "CostOfAcquisition"))
    End Sub

    <Fact>
    Public Sub J80_BranchObjectionsDashboardsAndPendingNcts()
        ' With BtnFlag "V" and an empty InvStatus, both objections for the branch in the date
        ' range are returned. With "R" and "E", as on the next line, the row Cell reads carries
        ' the objection text.
        Dim objections = Ask("Objection_Ktrackgo", "Fund", "117", "Trdate", "2026-01-01", "Todate", "2026-12-31", "Branch", "CHN01", "InvStatus", "", "BtnFlag", "V")
        Assert.Equal(2, objections("DtData").Count)
        Assert.Equal("Cheque not signed", Cell(Ask("Objection_Ktrackgo", "Fund", "117", "Trdate", "2026-01-01", "Todate", "2026-12-31", "Branch", "CHN01", "InvStatus", "R", "BtnFlag", "E"), "DtData", "Objection"))
        ' A lower-case "m" is accepted as the monthly frequency. "Q" on the line after next is
        ' answered with Error_Code "1".
        Dim monthly = Ask("Dashboard_Krackgo", "Frequency", "m", "UserId", "chn01.desk")
        ' The rows are cast from ArrayList to dictionaries so a predicate can search for a
        ' matching row. No single fixed row is relied on.
        Assert.Contains(CType(monthly("DtData"), ArrayList).Cast(Of Dictionary(Of String, Object)), Function(r) CStr(r("Period")) = "2026-11" AndAlso CStr(r("TrType")) = "SIP" AndAlso CStr(r("Amount")) = "4500")
        Assert.Equal("1", Cell(Ask("Dashboard_Krackgo", "Frequency", "Q", "UserId", "chn01.desk"), "Dtinformation", "Error_Code"))
        ' The _New dashboard adds ARN to each row, so a row for the distributor's SIP can be
        ' looked for.
        Dim byArn = Ask("Dashboard_Krackgo_New", "fund", "117", "trdate", "2026-10-01", "branch", "CHN01", "requid", "chn01.desk", "reqsource", "W", "Frequency", "M")
        Assert.Contains(CType(byArn("DtData"), ArrayList).Cast(Of Dictionary(Of String, Object)), Function(r) CStr(r("ARN")) = "ARN-12345" AndAlso CStr(r("TrType")) = "SIP")
        ' The lambda asks for one fund's pending NCTs and keeps only NctNo in answer order.
        ' Assert.Equal on the arrays therefore also checks that order.
        Dim ncts = Function(fund As String) CType(Ask("GetNCTKtrackgo", "fund", fund, "requid", "chn01.desk", "reqsource", "W")("DtData"), ArrayList).Cast(Of Dictionary(Of String, Object)).Select(Function(r) CStr(r("NctNo"))).ToArray()
        Assert.Equal({"NCT1001", "NCT1002"}, ncts("117"))   ' each fund's own pending NCTs, from its own database
        Assert.Equal({"NCT1004"}, ncts("120"))
        ' The deposit slip is rendered by the report server stand-in and served from the deposit-slip folder; the
        ' test variant merges the two banks' slips into one workbook.
        Dim slip As String = Cell(Ask("DepositSlip_Ktrackgo", "Fund", "117", "Trdate", "14/12/2026", "Branch", "CHN01", "RefNo", "R1"), "Dtinformation", "Path")
        ' The Path returned for the slip is an address to download, not a local file. The
        ' day-first Trdate appears month-first in the slip's string cell.
        Using client As New Net.WebClient()
            Assert.Contains("<ss:Data ss:Type=""String"">12/14/2026</ss:Data>", client.DownloadString(slip))
        End Using
        ' The test variant's Path is a local file read straight from disk. It holds two named
        ' worksheets, one per bank.
        Dim merged As String = IO.File.ReadAllText(Cell(Ask("DepositSlip_Ktrackgo_Test", "Fund", "117", "Trdate", "14/12/2026", "Branch", "CHN01", "RefNo", "R1", "email", ""), "Dtinformation", "Path"))
        Assert.Contains("ss:Name=""HDFC Bank Hard Copy""", merged)
        Assert.Contains("ss:Name=""Kbolt Go - Axis Bank Hard Copy""", merged)
    End Sub

    <Fact>
    Public Sub J81_ATamperProofStringDecodesOnlyWithItsKey()
        ' AskAsIs leaves operation values untouched, so value and key are encoded here by hand.
        ' The answer is the sealed string as plain text.
        Dim sealed As String = CStr(AskAsIs("Ktrack_TamperProofStringEncode", "value", Codec.Encode("folio 1170001001"), "key", Codec.Encode("desk-key")))
        ' The sealed string is encoded again before going back, and with the same key the service
        ' returns the original text.
        Assert.Equal("folio 1170001001", AskAsIs("Ktrack_TamperProofStringDecode", "value", Codec.Encode(sealed), "key", Codec.Encode("desk-key")))
        ' A different key makes the service answer with JSON text rather than the plain string, so
        ' Tables parses it. The error code is 115.
        Assert.Equal("115", Cell(Tables(AskAsIs("Ktrack_TamperProofStringDecode", "value", Codec.Encode(sealed), "key", Codec.Encode("other-key"))), "Dtinformation", "Error_Code"))
        ' No admin pairs are sent here, and the answer is compared directly as a string.
        Assert.Equal("Ravi@2026", CallServiceAsIs("DecryptString", "input", "ÎýêõÜ®¬®ª"))
    End Sub

    <Fact>
    Public Sub J82_TestOperationsSaveEchoMailAndUpload()
        ' TestSave's admin values are encoded by hand because CallServiceAsIs sends values
        ' unchanged. The record's id is then taken from the answer, not assumed.
        Dim saved = Tables(CallServiceAsIs("TestSave", "Adminusername", Codec.Encode(AdminUser), "Adminpassword", Codec.Encode(AdminPassword), "id", "T82", "name", "Asha", "sal", "50000", "doj", "2026-01-02"))
        ' The saved row is found by the id the service returned, and its name column must hold the
        ' posted name.
        Assert.Equal("Asha", StandInRows("SELECT name FROM test_employees WHERE id = '" & Cell(saved, "DtData", "id") & "'").Rows(0)(0))
        Assert.Equal("Welcome Asha ID :  7", CallServiceAsIs("TestAPI", "EID", "7", "ENAME", "Asha"))
        Assert.Equal("str=abc", CallServiceAsIs("ImageSave_test", "str", "abc"))
        Assert.Equal("4 data : YUdr", CallServiceAsIs("Captureimage", "base64img", "aGk"))
        ' testredirect answers nothing at all, so CallServiceAsIs yields Nothing.
        Assert.Null(CallServiceAsIs("testredirect"))

        ' The count before the calls lets only the mails these calls produce be picked out. They
        ' are read in arrival order.
        Dim before As Integer = MailReceived().Length
        ' The credential value "89" shows up in the mail as the mailer user name, along with port
        ' 2525, in the body text.
        Assert.Equal("SUCCESS1", CallServiceAsIs("testmail", "email", "meena.iyer@example.com", "content", "probe-82", "credential", "89"))
        Assert.Equal("0", Cell(Ask("TestMailForCurrency", "ToEmail", "ravi.kumar@example.com", "Amount", "1500"), "Dtinformation", "Error_Code"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Contains("probe-82|Port =2525|Username =mailer89", mails(0))
        ' The amount follows the rupee HTML entity in the second mail.
        Assert.Contains("&#8377.1500", mails(1))

        ' The file travels as Base64 of its ASCII bytes, and the service answers True once it is
        ' written.
        Assert.Equal(True, CallServiceAsIs("UploadToTempFolder", "pFileBytes", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("upload J82")), "pFileName", "t82.txt"))
        ' Five ".." steps climb from the test's base directory to the solution folder, where the
        ' service writes into src/Uploadedfile.
        Dim uploaded As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "Uploadedfile", "t82.txt")
        Assert.Equal("upload J82", IO.File.ReadAllText(uploaded))
        ' A shorter file under the same name replaces it whole.
        CallServiceAsIs("UploadToTempFolder", "pFileBytes", Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("J82")), "pFileName", "t82.txt")
        Assert.Equal("J82", IO.File.ReadAllText(uploaded))
    End Sub

End Class
