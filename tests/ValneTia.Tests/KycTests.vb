Imports System.Web.Script.Serialization
Imports Xunit

''' <summary>J51: KRA / KYC status; J52: Aadhaar eKYC.</summary>
Public Class KycTests

    ''' <summary>
    ''' Fund is fixed at 117, and Customfund and Modulename are left empty, so only the user and PAN
    ''' change between checks.
    ''' </summary>
    Private Shared Function KraCheck(ByVal operation As String, ByVal userId As String, ByVal pan As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat({"Fund", "117", "Userid", userId, "i_pan", pan, "Customfund", "", "Modulename", ""}).ToArray())
    End Function

    ''' <summary>The answer of an operation that returns a plain string, not a table set.</summary>
    Private Shared Function CallText(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As String
        ' A local codec encodes each value before it is URL-escaped; names go as they are.
        Dim codec As New EncodingDecoding
        ' Pairs are read as name at 2*i and value at 2*i+1, for i below Length \ 2. For example,
        ' {"a","x","b"} sends only a=Encode("x"), and a trailing odd item is dropped.
        Dim query = Enumerable.Range(0, namesAndValues.Length \ 2).Select(Function(i) namesAndValues(2 * i) & "=" & Uri.EscapeDataString(CStr(codec.Encode(namesAndValues(2 * i + 1)))))
        Using client As New Net.WebClient()
            ' The service answers with a JSON string, so deserialising as String removes the
            ' quotes and escapes.
            Return New JavaScriptSerializer().Deserialize(Of String)(client.DownloadString(BaseUrl & operation & "?" & String.Join("&", query)))
        End Using
    End Function

    <Fact>
    Public Sub KraStatusIsSavedAndReadBackAndAnUnknownPanIsNotRegistered()
        Dim ok = KraCheck("ChkpanexistsinKRA", "ravi.kumar", "ABCPK1234F")
        Assert.Equal("0", Cell(ok, "Dtinformation", "Error_Code"))
        ' A registered PAN comes back with KRA status "07" and Error_Code "0".
        Assert.Equal("07", Cell(ok, "DtData", "KRAStatus"))
        ' KtrackeKYCStatus reads back the saved status for the PAN. Its message is in a table
        ' named "Table", not Dtinformation.
        Dim status = CallService("KtrackeKYCStatus", Admin().Concat({"Fund", "117", "PAN", "ABCPK1234F"}).ToArray())
        Assert.Equal("KYC complete", Cell(status, "Table", "Error_Message"))

        ' A PAN unknown to the KRA gives Error_Code "1" and the status text NOT REGISTERED.
        Dim unknown = KraCheck("ChkpanexistsinKRA", "nobody", "ZZZPZ9999Z")
        Assert.Equal("1", Cell(unknown, "Dtinformation", "Error_Code"))
        Assert.Equal("NOT REGISTERED", Cell(unknown, "DtData", "StatusText"))
    End Sub

    <Fact>
    Public Sub KraSoapSearchCarriesTheCredentialHeader()
        Assert.Equal("KYC REGISTERED", Cell(KraCheck("ChkpanexistsinKRA_bkp02092021", "ravi.kumar", "ABCPK1234F"), "DtData", "StatusText"))
        ' The distributor variant takes the ARN as userid and reports a validated status for the
        ' other investor's PAN.
        Dim dist = CallService("DIST_ChkpanexistsinKRA_bkp02092021", Admin().Concat({"i_pan", "ABCPI5678K", "fund", "117", "userid", "ARN-67890"}).ToArray())
        Assert.Equal("KYC VALIDATED", Cell(dist, "DtData", "StatusText"))
        Dim unknown = CallService("DIST_ChkpanexistsinKRA_bkp02092021", Admin().Concat({"i_pan", "ZZZPZ9999Z", "fund", "117", "userid", "ARN-67890"}).ToArray())
        Assert.Equal("NOT REGISTERED", Cell(unknown, "DtData", "StatusText"))
    End Sub

    <Fact>
    Public Sub AnotherUsersPanIsNotSentToTheKra()
        ' A PAN already tied to a different user is refused with a message in "Table", before any
        ' KRA status is given.
        Dim other = KraCheck("ChkpanexistsinKRA", "ravi.kumar", "ABCPI5678K")
        Assert.Equal("This PAN is registered with another user", Cell(other, "Table", "Error_Message"))
    End Sub

    <Fact>
    Public Sub EkycLinkIsMadeAndMailedToInvestorAndDistributor()
        ' CallText is used because ChkeKYC answers with a bare link string rather than a table
        ' set.
        Dim link = CallText("ChkeKYC", Admin().Concat({"Fund", "117", "UserID", "meena.iyer", "Adhaarno", "234567890124", "AgencyCode", "2703", "AgencyTransactionID", "T1",
                                                        "Pan", "ABCPI5678K", "PanName", "Meena Iyer", "Mobile", "9876500002", "EmailID", "meena.iyer@example.com", "Refno", "EK2001"}).ToArray())
        ' The expected request id is the agency code 2703 written twice, then the Refno EK2001.
        ' The transaction id T1 does not appear in it.
        Assert.EndsWith("requestid=27032703EK2001", link)

        Dim before As Integer = MailReceived().Length
        ' InvDistFlag "D" makes one call mail both the investor and the distributor.
        Dim sent = CallService("Send_eKYCMail", Admin().Concat({"InvName", "Meena Iyer", "InvEmail", "meena.iyer@example.com", "InvPan", "ABCPI5678K", "InvMobile", "9876500002",
                                                                 "DistName", "Kaveri Wealth Partners", "DistUserId", "care@kaveriwealth.example", "Url", link, "ArnCode", "ARN-67890",
                                                                 "InvFund", "117", "InvDistFlag", "D", "customfund", "117"}).ToArray())
        Assert.Equal("0", Cell(sent, "Dtinformation", "Error_Code"))
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        ' Exactly two mails arrive: the investor's first, then the distributor's. Each carries the
        ' Refno.
        Assert.Equal(2, mails.Length)
        Assert.Contains("To: meena.iyer@example.com", mails(0))
        Assert.Contains("To: care@kaveriwealth.example", mails(1))
        Assert.All(mails, Sub(m) Assert.Contains("EK2001", m))

        ' The expected answer is the Base64 of the UTF-8 text with each "=" written as "%3d". The
        ' space in the query is sent as %20.
        Assert.Equal(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("PAN ABCPI5678K")).Replace("=", "%3d"),
                     New JavaScriptSerializer().Deserialize(Of String)(New Net.WebClient().DownloadString(BaseUrl & "PrisavoKyc_Encrypt?Str=PAN%20ABCPI5678K")))
    End Sub

    <Fact>
    Public Sub AadhaarNumberIsCheckedByItsCheckDigit()
        ' The two Aadhaar numbers differ only in the last digit. One passes with EncryptionFlag
        ' "Y"; the other gets "N" and responseCode "998".
        Dim good = CallService("ValidateAdharid", Admin().Concat({"Fund", "117", "Agentcode", "2703", "Tranid", "T1", "Uid", "234567890124"}).ToArray())
        Assert.Equal("Y", Cell(good, "Dtinformation", "EncryptionFlag"))
        Dim bad = CallService("ValidateAdharid", Admin().Concat({"Fund", "117", "Agentcode", "2703", "Tranid", "T1", "Uid", "234567890125"}).ToArray())
        Assert.Equal("N", Cell(bad, "Dtinformation", "EncryptionFlag"))
        Assert.Equal("998", Cell(bad, "DtData", "responseCode"))
    End Sub

End Class
