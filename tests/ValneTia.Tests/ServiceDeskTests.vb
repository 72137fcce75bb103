Imports Xunit

''' <summary>J61–J68: notifications and SIP reminders, complaints, branches, WhatsApp, SMS, translations, voice search.</summary>
Public Class ServiceDeskTests

    ''' <summary>
    ''' Puts the admin and device keys ahead of the operation's own name/value pairs, so each test
    ''' lists only its own arguments.
    ''' </summary>
    Private Shared Function Ask(ByVal operation As String, ByVal ParamArray namesAndValues() As String) As Dictionary(Of String, Object)
        Return CallService(operation, Admin().Concat(namesAndValues).ToArray())
    End Function

    <Fact>
    Public Sub J61_InvestorSeesNotificationsTheirTransactionAndSavedSipReminder()
        Dim list = Ask("getNotifications", "uid", "ravi.kumar")
        ' Dtdata deserializes as an array, so Count is its number of rows.
        Assert.Equal(2, list("Dtdata").Count)
        Assert.Equal("SIP processed", Cell(list, "Dtdata", "Title"))
        ' Fund and Ihno come from the first notification listed, so the detail follows whatever
        ' the list returns first. The key sent is IhNo while the column read is Ihno.
        Dim detail = Ask("GetNotificationData", "Fund", Cell(list, "Dtdata", "Fund"), "IhNo", Cell(list, "Dtdata", "Ihno"))
        Assert.Equal("4500", Cell(detail, "DtData", "Amount"))

        ' Reminder settings are saved for Ihno 2 and read back below by the same Ihno.
        Dim saved = Ask("SipDetailNotifications", "Ihno", "2", "DateNotification", "10", "NotificationFlag", "Y", "onedayNotificationFlag", "N", "twodaysNotificationFlag", "Y", "Timestamp", "08:30", "UserId", "meena.iyer")
        Assert.Equal("0", Cell(saved, "Dtinformation", "Error_Code"))
        Dim read = Ask("GetSipNotifications", "Ihno", "2")
        Assert.Equal("Taltevia Tax Saver Fund - Regular Growth", Cell(read, "DtData", "SchemeName"))
        Assert.Equal("Y", Cell(read, "DtData", "twodaysNotificationFlag"))
        Assert.Equal("08:30", Cell(read, "DtData", "Timestamp"))
        ' An Ihno with no saved reminder answers code 1.
        Assert.Equal("1", Cell(Ask("GetSipNotifications", "Ihno", "77"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J62_DistributorMarksANotificationRead()
        ' Notification 6 is marked read here and set back to N further down, so reruns start
        ' unread.
        Dim marked = Ask("NotificationUpdateRead_Distributor", "SlNo", "6", "Flag", "Y")
        Assert.Equal("0", Cell(marked, "Dtinformation", "Error_Code"))
        ' The first row of the distributor's list must carry the read flag just set.
        Dim list = Ask("GetNotifications_Distributor", "Pan", "AAAFK2222R")
        Assert.Equal("Client purchase", Cell(list, "Dtdata", "Title"))
        Assert.Equal("Y", Cell(list, "Dtdata", "ReadFlag"))
        Ask("NotificationUpdateRead_Distributor", "SlNo", "6", "Flag", "N")
        ' An unknown serial number answers code 1 rather than a silent success.
        Assert.Equal("1", Cell(Ask("NotificationUpdateRead_Distributor", "SlNo", "999", "Flag", "Y"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J63_QueriesAreRegisteredAndAComplaintIsMailedToSupport()
        ' A query on a known folio echoes its subject and folio back in DtData.
        Dim query = Ask("GetComplaint", "Fund", "117", "AcNo", "1170001002", "AppNo", "", "ChqNo", "", "InvName", "Meena Iyer", "EmailID", "meena.iyer@example.com",
                        "QrySub", "Units not credited", "TrnDate", "2026-03-28", "Comments", "", "Selqry", "PUR", "ReqBy", "I", "Agent", "ARN-67890")
        Assert.Equal("Units not credited", Cell(query, "DtData", "Subject"))
        Assert.Equal("1170001002", Cell(query, "DtData", "Acno"))
        ' A folio with no data answers code 1.
        Assert.Equal("1", Cell(Ask("GetComplaint", "Fund", "117", "AcNo", "1179999999", "AppNo", "", "ChqNo", "", "InvName", "", "EmailID", "", "QrySub", "x", "TrnDate", "", "Comments", "", "Selqry", "", "ReqBy", "I", "Agent", ""), "Dtinformation", "Error_Code"))

        ' Counted before the complaint so that Single() below finds exactly one new mail.
        Dim before As Integer = MailReceived().Length
        Dim complaint = Ask("Ktrackcomplaint", "Fund", "117", "Name", "Meena Iyer", "Folio", "1170001002", "Email", "meena.iyer@example.com", "Mobile", "9876500002", "Content", "Redemption not paid", "pan", "ABCPI5678K", "qrytype", "RED")
        Dim refno As String = Cell(complaint, "DtData", "REFNO")
        ' The REFNO from the answer is checked directly in the complaints table through a plain
        ' SQL query.
        Assert.Equal("1170001002", StandInRows("SELECT Acno FROM complaints WHERE RefNo = " & refno).Rows(0)(0))
        Dim mail As String = MailReceived().Skip(before).Single()
        ' The support mail carries the investor's address as its sender.
        Assert.Contains("From: meena.iyer@example.com", mail)
        Assert.Contains("Redemption not paid", mail)

        ' A complaint with blank content and PAN is refused, and the mail count must stay one
        ' above the starting count.
        Dim empty = Ask("Ktrackcomplaint", "Fund", "117", "Name", "Meena Iyer", "Folio", "1170001002", "Email", "meena.iyer@example.com", "Mobile", "9876500002", "Content", "", "pan", "", "qrytype", "RED")
        Assert.Equal("1", Cell(empty, "Dtinformation", "Error_Code"))
        Assert.Equal(before + 1, MailReceived().Length)

        ' GetDistPostQryData needs only the admin and device keys.
        Assert.Equal("Brokerage not received", Cell(Ask("GetDistPostQryData"), "DtData", "QueryType"))
    End Sub

    <Fact>
    Public Sub J64_BranchesOfACityComeNearestFirst()
        Assert.Equal(3, Ask("GetBranchList")("DtData").Count)
        ' From these coordinates CHN02 comes first and CHN01 second, ordered by nearness to the
        ' point.
        Dim near = Ask("GetBranchAddress", "City", "Chennai", "latde", "13.04", "longtde", "80.23")
        Assert.Equal("CHN02", Cell(near, "DtData", "BranchCode"))
        Assert.Equal("CHN01", Cell(near, "DtData", "BranchCode", 1))
        ' A city with no branch answers code 1.
        Assert.Equal("1", Cell(Ask("GetBranchAddress", "City", "Mysuru", "latde", "12.3", "longtde", "76.6"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J65_MessagesReachOnlyANumberThatOptedIn()
        ' Opting in must happen before any message is sent to this number.
        Dim optIn = Ask("WhatsAppOptsave", "Mobile", "9876500002", "Opt", "Y", "UserId", "meena.iyer", "Customfund", "")
        Assert.Equal("Optin successfully added.", Cell(optIn, "DtWhatsappResponse", "response_Message"))
        ' Shared message arguments reused by every send below; only mobNo changes.
        Dim message As String() = {"msgType", "template", "source", "KTRACK", "tmpltName", "", "locale", "en", "policy", "", "invDistFlag", "I", "entDate", "28/03/2026", "ihno", "5", "amount", "10000",
                                   "apiHeader", "", "fund", "117", "trtype", "PUR", "folio", "1170001002", "scheme", "TS", "toscheme", "", "untamtflag", "", "umrno", "", "bankname", "", "urn", "", "whatsappflag", "N"}
        Dim sent = Ask("Ktarck_CheckWhatsappMessage", {"mobNo", "9876500002"}.Concat(message).ToArray())
        Assert.Equal("success", Cell(sent, "DtMessageResponse", "response_Status"))
        ' The gateway's answer names the number with 91 in front of it, plus the template chosen.
        Assert.Contains("919876500002 add_purchase_msg", Cell(sent, "DtMessageResponse", "response_Message"))
        ' Opt flags saved for a number whose consent the gateway does not hold: nothing is sent to it.
        StandInRows("INSERT OR REPLACE INTO whatsapp_optins (Mobile, Opt, NetcoreOpt) VALUES ('919876500099', 'Y', 'Y')")
        ' Consent comes back as the text "false" under DtConsentResponse.
        Assert.Equal("false", Cell(Ask("Ktarck_CheckWhatsappMessage", {"mobNo", "9876500099"}.Concat(message).ToArray()), "DtConsentResponse", "response_optinStatus"))
        ' The queue number is parsed from the first send so the next send can be checked as the
        ' one after it.
        Dim queued As Integer = CInt(Text.RegularExpressions.Regex.Match(Cell(sent, "DtMessageResponse", "response_Message"), "Message (\d+)").Groups(1).Value)
        Assert.Contains("Message " & (queued + 1) & " queued", Cell(Ask("Ktarck_CheckWhatsappMessage", {"mobNo", "9876500002"}.Concat(message).ToArray()), "DtMessageResponse", "response_Message"))

        ' After opting out nothing is sent, and an empty Opt value is refused with code 1.
        Ask("WhatsAppOptsave", "Mobile", "9876500002", "Opt", "N", "UserId", "meena.iyer", "Customfund", "")
        Assert.Equal("Whatsapp is not opted", Cell(Ask("Ktarck_CheckWhatsappMessage", {"mobNo", "9876500002"}.Concat(message).ToArray()), "DtMessageResponse", "response_Message"))
        Assert.Equal("1", Cell(Ask("WhatsAppOptsave", "Mobile", "9876500002", "Opt", "", "UserId", "meena.iyer", "Customfund", ""), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J66_AnSmsIsQueuedWithTheFundSignature()
        Dim sms = Ask("SendMessageSMS", "Fund", "117", "MobileNo", "9876500002", "Msg", "Your SIP is due on the 10th")
        ' The row is read by the Slno the answer returns, and its text must have the fund
        ' signature appended.
        Assert.Equal("Your SIP is due on the 10th - NorvaNix MFS", StandInRows("SELECT Msg FROM sms_messages WHERE Slno = " & Cell(sms, "DtData", "Slno")).Rows(0)(0))
        ' An empty mobile number is refused.
        Assert.Equal("1", Cell(Ask("SendMessageSMS", "Fund", "117", "MobileNo", "", "Msg", "x"), "Dtinformation", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J67_ScreenTextsComeInTheAskedLanguage()
        Dim tamil = Ask("GetTranslationData", "Fund", "117", "Userid", "ravi.kumar", "Type", "LOGIN", "Lang", "ta", "CustomFund", "")
        Assert.Equal("உள்நுழைக", Cell(tamil, "Table1", "Text"))
        ' A language with no translations answers code 1 in table Table.
        Assert.Equal("1", Cell(Ask("GetTranslationData", "Fund", "117", "Userid", "ravi.kumar", "Type", "LOGIN", "Lang", "fr", "CustomFund", ""), "Table", "Error_Code"))
    End Sub

    <Fact>
    Public Sub J68_SpokenTextFindsActionsAndSchemes()
        ' A phrase maps to an action code and a single word to a scheme description; empty text is
        ' refused.
        Assert.Equal("SIP", Cell(Ask("VoiceSearch", "Search_text", "show my SIP", "Uid", "ravi.kumar", "InvDistFlag", "I"), "DtData", "Code"))
        Assert.Equal("Taltevia Liquid Fund - Direct Growth", Cell(Ask("VoiceSearch", "Search_text", "liquid", "Uid", "ravi.kumar", "InvDistFlag", "I"), "DtData", "Description"))
        Assert.Equal("1", Cell(Ask("VoiceSearch", "Search_text", "", "Uid", "ravi.kumar", "InvDistFlag", "I"), "Dtinformation", "Error_Code"))
    End Sub

End Class
