Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>P06–P14: SIP cancellation confirmation, version, FAQ, information, upload, NFO link mail, test mail, translation, script test pages.</summary>
Public Class InfoPageTests

    ''' <summary>A page method called as the page's script calls it: JSON posted to Page.aspx/Method, the "d" of the answer.</summary>
    Private Shared Function PageMethod(ByVal path As String, ByVal json As String) As String
        ' Posts the JSON as UTF-8 and returns the answer's "d" member through CStr.
        ' KeyNotFoundException is thrown if the answer has no "d".
        Using client As New WebClient()
            client.Encoding = Text.Encoding.UTF8
            client.Headers(HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
            Return CStr(New Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(client.UploadString(PageClient.SiteUrl & path, json))("d"))
        End Using
    End Function

    <Fact>
    Public Sub SipCancellationIsConfirmedWithTheOtpFromTheLink()
        Dim sip As String = StandInRows("SELECT SipId FROM sips WHERE Acno = '1170001002' AND Scheme = 'LF'").Rows(0)(0).ToString()
        Dim started = CallService("Ktrack_Dist_SipCancellation", Admin().Concat({"Fund", "117", "Agent", "ARN-67890", "Ihno", sip, "Trtype", "SIPC", "Pan", "ABCPI5678K", "Folio", "1170001002", "Uid", "ARN-67890", "Invdistflag", "A"}).ToArray())
        Assert.Equal("0", Cell(started, "Dtinformation", "Error_Code"))
        ' Takes the newest SMS (highest Slno) logged for this SIP under SIPC, for its OTP and
        ' message text.
        Dim sms = StandInRows("SELECT OtpNo, Msg FROM sms_log WHERE TrNo = '" & sip & "' AND TrType = 'SIPC' ORDER BY Slno DESC LIMIT 1").Rows(0)
        ' The link is the first run of non-space text from "http". A trailing period is trimmed
        ' and "%26amp;" turned back into '&'.
        Dim link As String = Regex.Match(CStr(sms("Msg")), "http\S+").Value.TrimEnd("."c).Replace("%26amp;", "&")

        Dim p As New PageClient()
        p.Open(link)
        Assert.Contains("Meena Iyer", p.Html)
        Assert.Contains("Kaveri Wealth Partners", p.Html)
        Assert.Contains("LF/DR/GR", p.Html)
        ' The real OTP prefixed with six zeros is rejected, and the SIP stays Active.
        p.PostBack("txtOtp", "000000" & CStr(sms("OtpNo")), "btnSubmit", "Confirm cancellation")
        Assert.Contains("PLease Enter Valid OTP", p.Html)
        Assert.Equal("Active", StandInRows("SELECT Status FROM sips WHERE SipId = " & sip).Rows(0)(0))
        p.PostBack("txtOtp", CStr(sms("OtpNo")), "btnSubmit", "Confirm cancellation")
        Assert.EndsWith("Success.html?refno=" & sip & "&trtype=SIPC", p.Url)
        Assert.Equal("Cancelled", StandInRows("SELECT Status FROM sips WHERE SipId = " & sip).Rows(0)(0))
        ' Once cancelled, the same link finds nothing left to confirm.
        Assert.Contains("No cancellation awaits confirmation", New PageClient().Open(link))
    End Sub

    <Fact>
    Public Sub VersionUpdateSetsTheVersionAnEmptyOneReadsIt()
        Assert.Contains("PageMethods.Version_Update", New PageClient().Open("VersionUpdate.aspx"))
        Assert.Equal("App version set to 17.4", PageMethod("VersionUpdate.aspx/Version_Update", "{""version"":""17.4""}"))
        ' An empty version sets nothing and returns the value set just before.
        Assert.Equal("17.4", PageMethod("VersionUpdate.aspx/Version_Update", "{""version"":""""}"))
    End Sub

    <Fact>
    Public Sub FaqQuestionsAnswersAndAccordion()
        Assert.Contains("""question"":""When is the NAV applied?""", PageMethod("FAQS.aspx/GetQuestionData", "{}"))
        Assert.Equal("""Requests received before 3 pm get the same day\u0027s NAV.""", PageMethod("FAQS.aspx/GetAnswerData", "{""questionNo"":""2""}"))
        Dim accordion As String = New PageClient().Open("FAQAccordian.aspx")
        Assert.Contains("<summary>How do I cancel a SIP?</summary><p>Choose the SIP under My SIPs", accordion)
        Assert.Contains("<summary>When is the NAV applied?</summary>", accordion)
    End Sub

    <Fact>
    Public Sub InformationAndScriptTestPagesOpen()
        Dim p As New PageClient()
        For Each page In {"FAQ", "Ktrack_termsconditions", "BankList", "KtrackImageupload", "jqtest"}
            Assert.Contains("</html>", p.Open(page & ".aspx"))
        Next
        p.Open("test.aspx")
        ' test.aspx ends up on test2.aspx with lblRefno=sample in the query.
        Assert.Contains("test2.aspx?lblRefno=sample", p.Url)
    End Sub

    <Fact>
    Public Sub UploadedDocumentIsSavedInKtrackUploadDoc()
        Dim p As New PageClient()
        p.Open("KtrackUpload.aspx")
        ' Ticks make the boundary differ between runs.
        Dim boundary As String = "----p10" & Date.Now.Ticks
        Dim body As New Text.StringBuilder()
        ' Every hidden field of the opened page is copied into the multipart body with its value
        ' HTML-decoded, so the upload arrives as a postback of that page.
        For Each m As Match In Regex.Matches(p.Html, "<input type=""hidden""[^>]*>")
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & PageClient.Attribute(m.Value, "name") & """" & vbCrLf & vbCrLf & WebUtility.HtmlDecode(PageClient.Attribute(m.Value, "value")) & vbCrLf)
        Next
        ' The btnsave part names the button that was pressed.
        body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""btnsave""" & vbCrLf & vbCrLf & "Save" & vbCrLf)
        body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""FileUpload1""; filename=""pan-ABCPI5678K.txt""" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "PAN ABCPI5678K" & vbCrLf)
        ' The closing boundary ends with "--".
        body.Append("--" & boundary & "--" & vbCrLf)
        Using client As New WebClient()
            client.Headers(HttpRequestHeader.ContentType) = "multipart/form-data; boundary=" & boundary
            Assert.DoesNotContain("Unable to save file", client.UploadString(PageClient.SiteUrl & "KtrackUpload.aspx", body.ToString()))
        End Using
        ' Climbs five directories from the test output folder, then down into src/KtrackUploadDoc,
        ' where the page is expected to save the file.
        Dim saved As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "src", "KtrackUploadDoc", "pan-ABCPI5678K.txt")
        Assert.Equal("PAN ABCPI5678K", IO.File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub NfoLinksAreMailedToEachDistributorOnce()
        ' Clearing SentOn marks every link as unsent, so each distributor gets a mail on this run.
        StandInRows("UPDATE iti_links SET SentOn = NULL")
        Dim before As Integer = MailReceived().Length
        Dim p As New PageClient()
        p.Open("ITINfoLinkGeneration.aspx")
        Assert.Contains(">Success<", p.PostBack("btnGenerateMail", "Generate mail"))
        Dim mails As String() = MailReceived().Skip(before).Select(Function(m) MailText(m)).ToArray()
        ' The distributor's mail must carry the encoded growth value stored for ARN-12345 after
        ' qparam.
        Assert.Contains(mails, Function(m) m.Contains("To: desk@sunrise-invest.example") AndAlso m.Contains("?Mob=TkZP&qparam=" & CStr(New EncodingDecoding().Encode(StandInRows("SELECT growth FROM iti_links WHERE ARN = 'ARN-12345'").Rows(0)(0).ToString()))))
        Assert.Contains(mails, Function(m) m.Contains("To: care@kaveriwealth.example"))
        Assert.Equal(0, StandInRows("SELECT COUNT(*) FROM iti_links WHERE SentOn IS NULL").Rows(0)(0))

        before = MailReceived().Length
        ' A second press, with every link already marked sent, sends no mail.
        p.PostBack("btnGenerateMail", "Generate mail")
        Assert.Equal(before, MailReceived().Length)
    End Sub

    <Fact>
    Public Sub TestMailPagesSendToTheAddressTypedAndNameAnEmptyOne()
        Dim before As Integer = MailReceived().Length
        Dim p As New PageClient()
        p.Open("MailTest.aspx")
        Assert.Contains("emailstatus", p.PostBack("txtMail", "ops.check@valnetia.example", "btnSubmit", "Send"))
        p.Open("TestMail.aspx")
        p.PostBack("txtEmail", "desk.check@valnetia.example", "Button1", "Send")
        Dim mails As String() = MailReceived().Skip(before).ToArray()
        Assert.Contains(mails, Function(m) m.Contains("To: ops.check@valnetia.example") AndAlso m.Contains("Subject: Test Mail"))
        Assert.Contains(mails, Function(m) m.Contains("To: desk.check@valnetia.example"))

        p.Open("MailTest.aspx")
        ' An empty address gives the page's error text instead of sending.
        Assert.Contains("Error occured", p.PostBack("txtMail", "", "btnSubmit", "Send"))
    End Sub

    <Fact>
    Public Sub TranslationShowsTheTextInTheChosenLanguageAndAsksForAnEmptyOne()
        Dim p As New PageClient()
        p.Open("Translation.aspx")
        Assert.Contains("முதலீட்டாளர் கணக்கு அறிக்கை", p.PostBack("txtTrnsFrm", "Investor account statement", "ddlTrnto", "ta", "btnTranslate", "Translate"))
        ' A single space counts as empty input and brings up the alert.
        Assert.Contains("alert('please enter input')", p.PostBack("txtTrnsFrm", " ", "btnTranslate", "Translate"))
    End Sub

End Class
