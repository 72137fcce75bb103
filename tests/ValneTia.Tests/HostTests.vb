Imports System.Net
Imports Xunit

''' <summary>The host: one started program keeps answering, whatever single request it met.</summary>
Public Class HostTests

    ''' <summary>
    ''' Returns only the login's Error_Code; "0" is taken as proof that the program still answers.
    ''' </summary>
    Private Shared Function Login() As String
        Return Cell(CallService("GetUserLoginnew_v17", Admin().Concat({"username", "ravi.kumar", "password", "Ravi@2026", "ReqBy", "I", "LoginMode", "N", "Token", "t", "CustomFund", ""}).ToArray()), "Dtinformation", "Error_Code")
    End Function

    Private Shared Function PennyDrop() As String()
        Return Admin().Concat({"IFSC", "DRBK0000456", "AccountNo", "33004455667", "MobileNo", "9876500002", "PAN", "ABCPI5678K", "InvestorName", "Meena Iyer", "RequestType", "PD",
                               "Fund", "117", "Consent", "Y", "APPID", "KTRACK", "CustomFund", "117", "CustomFundCode", ""}).ToArray()
    End Function

    ''' <summary>
    ''' Answers 200 when the download succeeds, and otherwise the HTTP status from the error
    ''' response. A WebException without a response, such as a refused connection, is not caught and
    ''' fails the test.
    ''' </summary>
    Private Shared Function StatusOf(ByVal url As String) As Integer
        Try
            Using client As New WebClient()
                client.DownloadString(url)
            End Using
            Return 200
        Catch ex As WebException When ex.Response IsNot Nothing
            Return CInt(DirectCast(ex.Response, HttpWebResponse).StatusCode)
        End Try
    End Function

    <Fact>
    Public Sub AGetOfTheWebRootAmidAnotherCallLeavesTheSettingsInPlace()
        CallService("ValidatePennyDrop", PennyDrop())
        ' The second penny drop runs on another thread so the root GET below can arrive while it
        ' is still in progress.
        Dim served = Task.Run(Function() CallService("ValidatePennyDrop", PennyDrop()))   ' a call that reads the settings again after its outside calls
        ' The 150 ms pause only makes the overlap likely; it does not guarantee it.
        Threading.Thread.Sleep(150)
        Assert.Equal(404, StatusOf(PageClient.SiteUrl))
        served.Wait()
        For i As Integer = 1 To 120   ' other pages: the settings already read for each page give way to a fresh read
            StatusOf(PageClient.SiteUrl & "NoSuchPage" & i & ".aspx")
        Next
        Assert.Equal("0", Login())
    End Sub

    <Fact>
    Public Sub AValueThatDoesNotFitItsParameterGetsAnErrorAndTheProgramRuns()
        ' fdt=bad cannot serve as a date, so the call answers 500; the login after it must still
        ' work.
        Assert.Equal(500, StatusOf(BaseUrl & "InsertMailBackSOARequesttranactionReport?refno=W1&reqtype=E&reqname=a%40b.c&funds=117&fdt=bad&tdt=2026-11-30&rdt=2026-12-14&pswd=x"))
        Assert.Equal("0", Login())
    End Sub

    <Fact>
    Public Sub AValueThatHoldsEqualsAndAmpersandArrivesWhole()
        Dim value As String = "pan=ABCPK1234F&ref=R1=="
        ' Expected is the Base64 of the UTF-8 bytes with '=' written as %3d. This holds only if
        ' the value's own '=' and '&' reached the service without splitting it into further
        ' parameters.
        Assert.Equal(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(value)).Replace("=", "%3d"), CallServiceAsIs("PrisavoKyc_Encrypt", "Str", value))
    End Sub

    <Fact>
    Public Sub ManyPennyDropsLeaveTheOutsideCallsFree()
        Dim args = PennyDrop()
        For i As Integer = 1 To 60   ' more than the connections web.config allows to one host
            CallService("ValidatePennyDrop", args)
        Next
        ' Timing starts after the 60 calls, so the 20-second bound covers just the two outside
        ' calls that follow.
        Dim clock = Stopwatch.StartNew()
        Assert.Equal("MEENA IYER", CallService("ValidatePennyDrop", args)("BeneName"))
        Assert.Equal("07", Cell(CallService("ChkpanexistsinKRA", Admin().Concat({"Fund", "117", "Userid", "ravi.kumar", "i_pan", "ABCPK1234F", "Customfund", "", "Modulename", ""}).ToArray()), "DtData", "KRAStatus"))
        Assert.True(clock.Elapsed.TotalSeconds < 20, clock.Elapsed.ToString())
    End Sub

End Class
