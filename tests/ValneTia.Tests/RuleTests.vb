Imports Xunit

''' <summary>
''' The rules every operation rests on: argument decoding, settings decoding, the admin/device
''' check and the request string that is logged.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub EncodeDecodeRoundTripKeepsCharactersThatEscapeChanges()
        Dim codec As New EncodingDecoding
        ' Space, plus, slash, non-ASCII letters and query-reserved characters must all survive the
        ' round trip, and the encoded form must hold no space.
        Dim text As String = "a b+c/é€@*_-.%&=?"
        Dim encoded As String = codec.Encode(text)
        Assert.DoesNotContain(" ", encoded)
        Assert.Equal(text, codec.Decode(encoded))
    End Sub

    <Fact>
    Public Sub TamperProofStringDecodeReturnsPayloadOrRefusesATamperedValue()
        ' One class encodes and another decodes with the same key, so both must share the format.
        Dim good As String = mobilePurchaseConfirmation_new.TamperProofStringEncode("Data Source=x;", "KBCONSTR")
        Assert.Equal("Data Source=x;", GetData.TamperProofStringDecode(good, "KBCONSTR"))
        ' Keeps the original from its first dash onward but swaps in a different base64 payload.
        ' The decode must notice the mismatch.
        Dim tampered As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Data Source=y;")) & good.Substring(good.IndexOf("-"))
        Assert.Equal("invalid TamperProofString", GetData.TamperProofStringDecode(tampered, "KBCONSTR"))
        ' A value with no dash cannot be split and gets the same refusal text.
        Assert.Equal("invalid TamperProofString", GetData.TamperProofStringDecode("no dash here", "KBCONSTR"))
    End Sub

    Private Shared Function AdminCheck(ParamArray values() As String) As String
        Dim codec As New EncodingDecoding
        ' Each value is encoded as a client would send it. Nothing stays Nothing, to test an
        ' absent argument.
        Dim encoded As String() = values.Select(Function(v) If(v Is Nothing, Nothing, CStr(codec.Encode(v)))).ToArray()
        ' The name list gives the order the five values are read in.
        Dim ds As DataSet = New SmartService().Checkvalidadmin_imei(encoded, "Adminusername, Adminpassword, IMEI, OS, APKVer")
        Return ds.Tables(0).Rows(0)("Error_Code").ToString()
    End Function

    <Fact>
    Public Sub AdminCheckAnswersItsCodes()
        ' Traced cases: an upper-case user name gives 500, an empty user 103, and a wrong-case
        ' password 101. An empty or absent IMEI, OS or APKVer gives 104.
        Assert.Equal("500", AdminCheck("APIADMIN", "Adm1n!pass", "imei1", "ANDROID", "17"))
        Assert.Equal("103", AdminCheck("", "Adm1n!pass", "imei1", "ANDROID", "17"))
        Assert.Equal("101", AdminCheck("apiadmin", "adm1n!pass", "imei1", "ANDROID", "17"))
        Assert.Equal("104", AdminCheck("apiadmin", "Adm1n!pass", "", "ANDROID", "17"))
        Assert.Equal("104", AdminCheck("apiadmin", "Adm1n!pass", "imei1", Nothing, "17"))
        Assert.Equal("104", AdminCheck("apiadmin", "Adm1n!pass", "imei1", "ANDROID", ""))
    End Sub

    <Fact>
    Public Sub RequestStringNeedsAsManyNamesAsValues()
        ' Names are split at commas without trimming, so " b" keeps its space. Each pair is
        ' written as method, name and value, and Nothing prints as empty.
        Assert.Equal("M : a : xM :  b : ", SmartService.Preparereqrespstring("M", New String() {"x", Nothing}, "a, b"))
        ' One value for two names yields an empty string rather than a partial one.
        Assert.Equal("", SmartService.Preparereqrespstring("M", New String() {"x"}, "a, b"))
    End Sub

End Class
