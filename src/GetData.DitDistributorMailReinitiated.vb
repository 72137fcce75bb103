' Builds and sends an HTML notice to a distributor's agent that a distributor-initiated
' transaction has been reinitiated and that the investor has been asked to confirm it. The single
' method reads the first row of table 1 of the transaction DataSet, and of the investor DataSet
' for name and contact. It checks that each column exists before reading it, so one routine copes
' with result sets of different shapes; where several columns feed one variable, the one read last
' wins. It then turns raw transaction type codes into display text, composes a fixed body, and
' sends through a late-bound CDO.Message configured from appSettings. Every failure is caught and
' logged rather than thrown.
Imports System.Data
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Text
Imports System.Configuration
Imports System.Security.AccessControl
Imports System.Globalization
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.Script.Serialization
Imports System.Net.Mail

Partial Public Class GetData

    ''' <summary>
    ''' userid is used only when logging a failure. pangno may be empty on entry and can still be
    ''' filled later from the panno column.
    ''' </summary>
    Public Function PrepareMail_TalteviaDIT_Dist_reinitiate(ByVal Dstraninfo As DataSet, ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, Optional ByVal pangno As String = "", Optional ByVal Distflag As String = "") As String

        Dim strquery, arndist As String
        Dim dsdetails As DataSet
        Dim Appno As String
        Dim newhtml As StringBuilder
        Dim arnkarvy, PrepareMailPath As String
        Dim MailRecepient As String
        Dim ist, sipstdt, sipenddt, sipausestdt As String
        Dim arnno, arnno1, euinno, euinno1 As String
        Dim scheme, schdesc As String
        Dim fromemail As String  'system email
        Dim frmEmail As String  'system email
        Dim frmEmail_NEW As String  'system email
        Dim frmEmail_NEW_dist As String
        Dim frmEmail_NEW_distKboltgo As String
        Dim fromEmailid_Miraedistributor As String
        Dim ToEmail As String  'managerEMail
        Dim BCCEmail As String  'can be used for BCC
        Dim invEmail As String
        Dim invname As String
        Dim icici, prodcd, NCHPSV, NCHPVB, pln, opt, pln1, opt1 As String
        Dim Amt, ihno, fldname, phdrval, fillval, sstate, RMEmail, fidde As String
        Dim trtype, subtrtype As String
        Dim account, trueamt As String
        Dim tscheme As String
        Dim tpln As String
        Dim topt As String
        Dim sipamt, Units, PansharedStr, DDSipAmt As String
        Dim trxnvalidtill, sipauseenddt As String
        Dim Fund, selfund As String
        Dim fhname As String
        Dim url1 As String
        Dim amtval As String
        Dim ihnoreq As String
        Dim refnoval As String
        Dim txt As String
        Dim fdname As String
        Dim ssate As String
        Dim acno, Euin, abm, rmname, brokerage, AllotStart, AllotEnd As String
        Dim initiateon, initiateon1 As String
        Dim smtpserver As String
        Dim statusdesc As String
        Dim baseurl As String
        Dim arntype As String
        Dim smtpserverport As String
        Dim sendusing As String
        Dim smtpauthenticate As String
        Dim sendusername As String
        Dim sendpassword As String
        Dim emailcode As String
        Dim filename As String
        Dim dt As String
        Dim CREsiptrxnno, CREsiptrxnno1, hdnurn, distrtexist, eventname As String
        Dim uinno As String
        Dim invIntermediary, dd_loginentity, Logofrom As String
        Dim Msg As String
        Dim msgToHDFC, MsgToSendHDFC, arncode As String
        Dim optdemail As String

        ' Everything, including the configuration reads, sits inside one Try, so a failure at any
        ' step before Send means no mail goes out and only a log entry records it.
        Try
            ' Each lookup ends in ToString, so a missing appSettings key throws
            ' NullReferenceException here and the Catch logs it; all of these keys must exist for
            ' a mail to be sent.
            frmEmail = System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString
            fromemail = "mfspins@prisavo.com"
            smtpserver = System.Configuration.ConfigurationManager.AppSettings("Server").ToString
            sendusername = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString
            sendpassword = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString
            smtpserverport = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString
            sendusing = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString
            smtpauthenticate = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString
            frmEmail_NEW = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW").ToString
            frmEmail_NEW_dist = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributor").ToString
            frmEmail_NEW_distKboltgo = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString
            fromEmailid_Miraedistributor = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString

            newhtml = New StringBuilder
            eventname = ""
            ' Rows(0) assumes table 1 has at least one row; an empty table throws
            ' IndexOutOfRangeException and ends in the Catch.
            If dsinvdetails.Tables(1).Columns.Contains("cm_name") = True Then
                invname = dsinvdetails.Tables(1).Rows(0)("cm_name").ToString
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_email") = True Then
                invEmail = dsinvdetails.Tables(1).Rows(0)("cm_email").ToString
            End If

            If dsinvdetails.Tables(1).Columns.Contains("cm_mobile") = True Then
                ihnoreq = dsinvdetails.Tables(1).Rows(0)("cm_mobile").ToString
            End If

            If Dstraninfo.Tables(1).Columns.Contains("agentname") = True Then
                fldname = Dstraninfo.Tables(1).Rows(0)("agentname").ToString
            End If

            If Dstraninfo.Tables(1).Columns.Contains("acno") = True Then
                ' An account number of "0" switches the investor email to the email column of the
                ' transaction row; a dd_email column further down still overrides it.
                If Dstraninfo.Tables(1).Rows(0)("acno").ToString = "0" Then
                    If Dstraninfo.Tables(1).Columns.Contains("email") = True Then
                        invEmail = Dstraninfo.Tables(1).Rows(0)("email").ToString
                    End If
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("refno") = True Then
                ' This is a direct Object-to-String assignment, so a DBNull value throws
                ' InvalidCastException, whereas the Convert.ToString reads turn DBNull into an
                ' empty string.
                refnoval = Dstraninfo.Tables(1).Rows(0)("refno")
            End If

            ' refnoval is set in turn from refno, dd_appno and then appno, and the last present
            ' column wins. A row with refno "R1" and appno "A9" puts "A9" in the subject and
            ' header.
            If Dstraninfo.Tables(1).Columns.Contains("dd_appno") = True Then
                refnoval = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_acno") = True Then
                account = Dstraninfo.Tables(1).Rows(0)("dd_acno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_ihno") = True Then
                ihno = Dstraninfo.Tables(1).Rows(0)("dd_ihno")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("scheme_desc") = True Then
                schdesc = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("scheme_desc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_optiondesc") = True Then
                opt = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_optiondesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_plandesc") = True Then
                pln = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_plandesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_mobileno") = True Then
                ihnoreq = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_mobileno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_email") = True Then
                invEmail = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_email"))
            End If
            ' RMEmail becomes the only To address; an agentmailid column, read later, replaces
            ' this value.
            If Dstraninfo.Tables(1).Columns.Contains("agentemail") = True Then
                RMEmail = Dstraninfo.Tables(1).Rows(0)("agentemail").ToString
            End If

            ' The distributor code is taken from dd_Distributor, then arncode, then arncode1, each
            ' overriding the one before when present.
            If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") = True Then
                arnkarvy = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Distributor"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("abm_name") = True Then
                fldname = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("abm_name"))
            End If

            ' trtype is upper-cased once here. Later lines call trtype.ToUpper with no guard, so a
            ' result set without this column fails there and ends in the Catch.
            If Dstraninfo.Tables(1).Columns.Contains("trtype") = True Then
                trtype = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("trtype")).ToUpper
            End If


            Dim indate As Date
            If Dstraninfo.Tables(1).Columns.Contains("dd_txndttime") = True Then
                ' Date.Parse reads with the current culture, but the output uses the invariant
                ' pattern "dd/MM/yyyy hh:mm:ss tt", for example "09/04/2021 03:07:00 PM". The
                ' 12-hour clock with AM/PM is needed for the split into initiateon1 below.
                indate = Date.Parse(Dstraninfo.Tables(1).Rows(0)("dd_txndttime").Trim)
                ist = indate.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)

            End If
            If Dstraninfo.Tables(1).Columns.Contains("initiatedon") = True Then

                ' The raw code "PAUS" is compared here, before the mapping to "SIP Pause" further
                ' down. For a pause the source text is kept unparsed, so its shape is whatever the
                ' data holds.
                If (trtype.ToUpper()) = "PAUS" Then
                    ist = Dstraninfo.Tables(1).Rows(0)("initiatedon").ToString
                Else
                    indate = Date.Parse(Dstraninfo.Tables(1).Rows(0)("initiatedon").Trim)
                    ist = indate.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)


                End If

            End If
            If Dstraninfo.Tables(1).Columns.Contains("trxnvalidtill") = True Then
                trxnvalidtill = Dstraninfo.Tables(1).Rows(0)("trxnvalidtill")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode") = True Then
                arnkarvy = Dstraninfo.Tables(1).Rows(0)("arncode")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("euincode") = True Then
                euinno = Dstraninfo.Tables(1).Rows(0)("euincode")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("acno") = True Then
                account = Dstraninfo.Tables(1).Rows(0)("acno")
            End If
            ' Only the codes ADD, NEW and PAUS are renamed for display; other codes such as SWITCH
            ' pass through upper-cased.
            If trtype.ToUpper() = "ADD" Then
                trtype = "Additional Purchase"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Scheme") = True Then
                scheme = Dstraninfo.Tables(1).Rows(0)("Scheme")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Pln") = True Then
                pln1 = Dstraninfo.Tables(1).Rows(0)("Pln")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Opt") = True Then
                opt1 = Dstraninfo.Tables(1).Rows(0)("Opt")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Amount") = True Then
                Amt = Dstraninfo.Tables(1).Rows(0)("Amount")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("AMOUNT_UNITS") = True Then
                fillval = Dstraninfo.Tables(1).Rows(0)("AMOUNT_UNITS")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Amt") = True Then
                ' Val reads the leading number and gives 0 for an empty or non-numeric value, so
                ' dd_Amt replaces Amount only when it is positive.
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Amt"))) > 0 Then
                    Amt = Dstraninfo.Tables(1).Rows(0)("dd_Amt")
                End If
            End If
            If trtype.ToUpper() = "NEW" Then
                trtype = "New Purchase"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") = True Then
                ' A positive SIP amount relabels the transaction as "New Purchase With SIP"
                ' whatever trtype was. A numeric 1500 is formatted as "1500.00"; a string value is
                ' left as it is by the format.
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))) > 0 Then
                    DDSipAmt = (String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0)("dd_sipamount")))
                    trtype = "New Purchase With SIP"
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("appno") = True Then
                refnoval = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipstartdt") = True Then
                sipstdt = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipstartdt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipenddt") = True Then
                sipenddt = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipenddt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_fund") = True Then
                selfund = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_fund"))
            End If
            ' urnno, if present, overrides URN.
            If Dstraninfo.Tables(1).Columns.Contains("URN") = True Then
                CREsiptrxnno1 = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("URN"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("urnno") = True Then
                CREsiptrxnno1 = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("urnno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("panno") = True Then

                ' A panno column overrides the pangno argument, and that value decides whether
                ' checkinvtoken runs below.
                pangno = Dstraninfo.Tables(1).Rows(0)("panno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Units") = True Then
                Units = Dstraninfo.Tables(1).Rows(0)("Units")
            End If

            ' SWITCH and STP still match here because the earlier mapping only rewrites ADD and
            ' NEW.
            If trtype.ToUpper() = "SWITCH" Or trtype.ToUpper() = "STP" Then
                If Dstraninfo.Tables(1).Columns.Contains("tscheme") = True Then
                    tscheme = Dstraninfo.Tables(1).Rows(0)("tscheme")
                End If
                If Dstraninfo.Tables(1).Columns.Contains("tpln") = True Then
                    tpln = Dstraninfo.Tables(1).Rows(0)("tpln")
                End If
                If Dstraninfo.Tables(1).Columns.Contains("topt") = True Then
                    topt = Dstraninfo.Tables(1).Rows(0)("topt")
                End If
            End If

            If trtype.ToUpper() = "REDEMPTION" Or trtype.ToUpper() = "SWITCH" Then
                If Dstraninfo.Tables(1).Columns.Contains("subtrtype") = True Then
                    subtrtype = Dstraninfo.Tables(1).Rows(0)("subtrtype")
                End If
            End If
            ' A VB comparison with "" is also True for Nothing, so the last name is used when the
            ' investor table had no cm_name column or an empty value. An invname column below
            ' still overrides it.
            If invname = "" Then
                If Dstraninfo.Tables(1).Columns.Contains("dd_lname") = True Then
                    invname = Dstraninfo.Tables(1).Rows(0)("dd_lname").ToString
                End If
            End If

            If trtype.ToUpper() = "PAUS" Then
                trtype = "SIP Pause"


            End If

            If Dstraninfo.Tables(1).Columns.Contains("sippausesrtdt") = True Then
                sipausestdt = Dstraninfo.Tables(1).Rows(0)("sippausesrtdt")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippauseentdt") = True Then
                ' Only the date part is kept for the pause end date, as dd/MM/yyyy.
                indate = Date.Parse(Dstraninfo.Tables(1).Rows(0)("sippauseentdt"))
                sipauseenddt = indate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            End If

            If Dstraninfo.Tables(1).Columns.Contains("agentmailid") = True Then
                RMEmail = Dstraninfo.Tables(1).Rows(0)("agentmailid")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("invname") = True Then
                invname = Dstraninfo.Tables(1).Rows(0)("invname")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("arncode1") = True Then
                arnkarvy = Dstraninfo.Tables(1).Rows(0)("arncode1")
            End If

            ' rmname starts as an empty string rather than Nothing, so it is never unset after
            ' this point.
            rmname = ""
            If Dstraninfo.Tables(1).Columns.Contains("rmname") = True Then
                rmname = Dstraninfo.Tables(1).Rows(0)("rmname").ToString
            End If


            ' There is no ToString here, so a missing key leaves Logofrom as Nothing and the img
            ' tag gets an empty src instead of throwing.
            Logofrom = System.Configuration.ConfigurationManager.AppSettings("Miraelogo")
            ' The body is fixed text plus the logo and the investor name; the transaction fields
            ' reach the mail only through the subject and the custom header.
            newhtml.Append("<html><body><table width='85%'><tr><td><img src='" & Logofrom & "' /></td></tr>")
            newhtml.Append("<tr><td>&nbsp;</td></tr>")
            newhtml.Append("<tr><td>Dear Partner,</b></td></tr>")
            newhtml.Append("<tr><td><br></td></tr>")
            newhtml.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia Asset Mutual Fund!!</span></td></tr>")
            newhtml.Append("<tr><td>&nbsp;</td></tr>")
            newhtml.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We Thank you for recommending our funds to your esteemed investor " & invname & ".</span></td></tr>")
            newhtml.Append("<tr><td>&nbsp;</td></tr>")
            newhtml.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>We have sent an email requesting the Investor to confirm the transaction. As such, we also request you to kindly check with the Investor on the receipt of the transaction link.</td></tr>")
            newhtml.Append("<tr><td>&nbsp;</td></tr>")
            newhtml.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-0000 or email to: customercare@miraeasset.com </td></tr>")
            newhtml.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
            newhtml.Append("<tr><td>&nbsp;</td></tr>")
            newhtml.Append("<tr><td>Warm Regards,</td></tr>")
            newhtml.Append("<tr><td>Team-Investor Relations</td></tr>")
            newhtml.Append("<tr><td>Taltevia Asset Mutual Fund</td></tr>")

            newhtml.Append("<tr><td><br><br><br><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
            newhtml.Append("</table></body></html>")
            ' A non-empty PAN is passed to checkinvtoken; otherwise PansharedStr is set to an
            ' empty string.
            If pangno <> "" Or pangno <> vbNullString Then
                PansharedStr = checkinvtoken(pangno)
            Else
                PansharedStr = ""
            End If

            Dim dates As String() = New String(4) {}
            ' The format string holds no placeholders, so String.Format returns the "dd-MM-yyyy"
            ' text unchanged. Splitting it on "-" gives day, month and year, which are put back as
            ' month-day-year; "09-04-2021" becomes "04-09-2021".
            dates(0) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1)
            dates(1) = "-"
            dates(2) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0)
            dates(3) = "-"
            dates(4) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)
            Appno = String.Concat(dates)
            initiateon1 = ""
            ' When ist has exactly three "/" parts, day and month are swapped in the same way.
            ' "09/04/2021 03:07:00 PM" becomes "04-09-2021 03:07:00 PM", with the time kept in the
            ' year part; any other shape, such as a raw pause value, leaves initiateon1 empty.
            If ist <> "" Then
                Dim arrords() As String = ist.Split("/")

                If arrords.Length = 3 Then
                    Dim dates1 As String() = New String(4) {}
                    dates1(0) = ist.Split("/")(1)
                    dates1(1) = "-"
                    dates1(2) = ist.Split("/")(0)
                    dates1(3) = "-"
                    dates1(4) = ist.Split("/")(2)
                    initiateon1 = String.Concat(dates1)
                End If
            End If

            Dim objjMsg As Object
            ' CreateObject binds late to the Windows CDO COM component, so it must be registered
            ' on the server; a failure here ends in the Catch.
            objjMsg = CreateObject("CDO.Message")
            ' The SMTP server, port, send method and credentials all come from the appSettings
            ' values read at the top; Update commits them before sending.
            With objjMsg.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = sendusername
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = sendpassword
                .Update()
            End With
            With objjMsg.Fields
                ' The custom header joins fund, account and reference with underscores, for
                ' example "..._F1_12345_A9", so that the sent mail can be traced back to this
                ' transaction.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" & selfund & "_" & account & "_" & refnoval
                .Update()
            End With
            objjMsg.From = fromEmailid_Miraedistributor  'system email
            Dim uinnoarryobj As String = ""

            ' Only the agent address set from agentemail or agentmailid is used as the recipient;
            ' if neither column exists, To is left unset.
            objjMsg.To = RMEmail
            objjMsg.bcc = System.Configuration.ConfigurationManager.AppSettings("TalteviaBccMailids")

            ' With trtype "New Purchase With SIP" and refnoval "A9" the subject reads "Distributor
            ' Initiated Reinitiate New Purchase With SIP Transaction – Ref : A9".
            objjMsg.subject = "Distributor Initiated Reinitiate " & trtype & " Transaction – Ref : " & refnoval
            objjMsg.htmlBody = newhtml.ToString
            ' A blank or whitespace-only path skips the attachment; any other value must be a path
            ' that CDO can open.
            If attachment.Trim <> "" Then
                objjMsg.AddAttachment(attachment)
            End If
            ' Send is the last step inside the Try, so any exception it raises is logged below and
            ' no retry is made.
            objjMsg.Send()

            objjMsg = Nothing
        Catch ex As Exception

            ' The exception is logged with its message, source, the current time, a fixed label
            ' and the caller's userid, and is not rethrown, so callers cannot tell from an
            ' exception whether the mail went out.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "PrepareMail_TalteviaDIT_Dist", userid)
        End Try

        ' The same variable is returned whether the send succeeded or the Catch ran.
        Return emailcode
    End Function


End Class
