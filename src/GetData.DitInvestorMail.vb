Imports System.ServiceModel.Activation
Imports System.Web.Mail
Imports System.Web
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Math
Imports System.Security.Cryptography
Imports System.Web.HttpContext
Imports System.Web.HttpRequest
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Web.UI.Page
Imports Microsoft.VisualBasic
Imports PrisavoBseWcfClient.PrisavoData
Imports System.Net.Mail


Partial Public Class GetData
    ''' <summary>
    ''' Builds and sends the confirmation mail for one transaction. Only row 0 of table 1 in each
    ''' dataset is read. It also logs which path was taken and saves an adviser or RM notification.
    ''' Where several columns feed the same field, the one read last wins, so keep the read order.
    ''' </summary>
    Public Function PrepareMail_TalteviaDIT_Inv(ByVal Dstraninfo As DataSet, ByVal dsinvdetails As DataSet, ByVal attachment As String, userid As String, url As String, pangno As String, Os As String, Distflag As String, otp As String) As String
        ' Every local here starts as Nothing. A field whose column is absent stays Nothing. In the
        ' tests below Nothing compares equal to "", and in concatenation it adds nothing, so the
        ' body, subject and header still build without it.
        Dim _result, investorname, email, SchemeName, Amount, invemail, invmobile, distname, abm_name As String
        Dim rm_name, agencycode As String
        Dim amc, mail, mobile, product, option1, trtype As String
        Dim stt As String
        Dim dy, dm, dd As String
        Dim Username, Password, Mailfrom, Mailto, distpanno, distcode, Bimobno, BiUserName, arncodeinv, ModeofPayment As String
        Dim body As StringBuilder
        Dim campaignid As String
        Dim smtpserver As String
        Dim sendusing As String
        Dim smtpserverport As String
        Dim smtpauthenticate As String
        Dim MIMEText As String
        Dim dsk1 As String

        Dim Trxnref As String
        Dim rejstatus As String
        Dim invprof As String
        Dim invpan As String
        Dim txndttime As String
        Dim trxnexpiry As String
        Dim agentemp As String
        Dim acno As String
        Dim appno As String
        Dim sipfolio As String
        Dim ReasonSuspend As String
        Dim trscheme As String
        Dim tramount As String
        Dim dd_Amt As String
        Dim dd_Units As String
        Dim sipamount As String
        Dim CompanyName As String
        Dim AmcLogo As String
        Dim ccname As String
        Dim trrefno As String
        Dim recrefno As String
        Dim scheme As String
        Dim trseries As String
        Dim trurn As String
        Dim schemedesc As String
        Dim planname As String
        Dim optionname As String
        Dim trtrxndate As String
        Dim strdate As String
        Dim enddate As String
        Dim registermode As String
        Dim startdate As String
        Dim trfundname As String
        Dim tscheme As String
        Dim toption As String
        Dim tplan As String
        Dim subtrxntype As String

        Dim Remarks As String
        Dim ifa As String

        Dim ordtotalamount As String
        Dim acno_first As String
        Dim acno_Folio As String
        Dim acno_FirstRegDate As String

        Dim startdate1 As String
        Dim enddate1 As String
        Dim strdate1 As String
        Dim totalinvamount As String
        Dim Scheme_one As String
        Dim amccode As String
        Dim FromDate As String
        Dim ToDate As String
        Dim purtype As String
        Dim purmode As String
        Dim svtaccno As String
        Dim Schcode As String
        Dim Schplncode As String
        Dim Schoptcode As String
        Dim purcode As String
        Dim startdateins As String
        Dim enddateins As String
        Dim ifaarn As String
        Dim transalias As String
        Dim euinarn As String
        Dim arncode As String
        Dim transdate As String
        Dim buyslno As String
        Dim paydate As String
        Dim paytime As String
        Dim ihno As String
        Dim swmod As String
        Dim DecisionBitssRefNo As String
        Dim OTP_ As String
        Dim nofund As String
        Dim basecode As String
        Dim rcode As String

        Dim title As String
        Dim depresistatus As String
        Dim depoperational As String
        Dim scheme_desc As String
        Dim fm_optiondesc As String
        Dim fm_plandesc As String
        Dim mobno As String
        Dim dep_dpmodvalfield As String
        Dim kycres As String
        Dim bankno As String
        Dim bankname As String
        Dim cmbseno As String
        Dim temprno As String
        Dim jrbankno As String
        Dim jrbankname As String
        Dim jrcmbseno As String
        Dim jrtemprno As String
        Dim Garduserid As String
        Dim invnam As String
        Dim tempdate As String
        Dim AmtUnits As String
        Dim SIPTenure As String
        Dim Remarkssta As String
        Dim remark As String

        Dim bankno1 As String
        Dim bankname1 As String
        Dim cmbseno1 As String
        Dim temprno1 As String

        Dim bankno2 As String
        Dim bankname2 As String
        Dim cmbseno2 As String
        Dim temprno2 As String
        Dim SipPresent As String

        Try
            Mailfrom = "notifications@mailer.example"


            ' A missing key makes ToString throw. The call then ends in the Catch before any log,
            ' notification or mail.
            smtpserver = ConfigurationManager.AppSettings("Server").ToString()
            ' The SMTP user name and password are used only in the CDO configuration fields below.
            Username = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Password = ConfigurationManager.AppSettings("smtpPassword").ToString()
            ' Port, send method and authentication flag stay as configuration text and go to CDO
            ' unchanged, so each key must hold a value CDO accepts for that field.
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            ' MIMEText holds the configured sender address that becomes the message's From.
            MIMEText = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            ' The body is built by appending HTML rows in a fixed order: logo, greeting, at most
            ' one type-specific section, signature, an optional risk line, then the closing tags.
            body = New StringBuilder()
            ' Bimobno and BiUserName start as "" so they are empty rather than Nothing when
            ' nothing replaces them. BiUserName is replaced only by an rmname column.
            Bimobno = ""
            BiUserName = ""
            ' Both datasets need a table at index 1 with at least one row, or the index throws
            ' into the Catch. A missing column leaves its field Nothing without error.
            If Dstraninfo.Tables(1).Columns.Contains("rmname") Then
                ' ToString on a DBNull cell gives "", so a null rmname leaves BiUserName empty.
                BiUserName = Dstraninfo.Tables(1).Rows(0).Item("rmname").ToString()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("ModeofPayment") Then
                ' Without this column ModeofPayment stays Nothing, and the ENACH subject test near
                ' the end is then false for every type.
                ModeofPayment = Dstraninfo.Tables(1).Rows(0).Item("ModeofPayment").ToString()
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_name") Then
                ' The name from the investor master is tried first. The dd_lname and invname
                ' columns are consulted only while the name is still empty.
                investorname = dsinvdetails.Tables(1).Rows(0).Item("cm_name").ToString()
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_email") Then
                ' invemail becomes the message's To address. Its sources, in reading order, are
                ' cm_email, the transaction email when acno is "0", then dd_email.
                invemail = dsinvdetails.Tables(1).Rows(0).Item("cm_email").ToString()
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_mobile") Then
                ' A dd_mobileno column read further down replaces this number when present.
                invmobile = dsinvdetails.Tables(1).Rows(0).Item("cm_mobile").ToString()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("agentname") Then
                distname = Dstraninfo.Tables(1).Rows(0).Item("agentname").ToString()
            End If
            ' An acno of "0" takes the email from the transaction row instead of the investor
            ' master. A dd_email column read later overrides both.
            If Dstraninfo.Tables(1).Columns.Contains("acno") Then
                ' This is an exact string match, so "0" qualifies while "00" or " 0" does not.
                If Dstraninfo.Tables(1).Rows(0).Item("acno").ToString() = "0" Then
                    If Dstraninfo.Tables(1).Columns.Contains("email") Then
                        invemail = Dstraninfo.Tables(1).Rows(0).Item("email").ToString()
                    End If
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("refno") Then
                ' Reads without Convert.ToString convert implicitly and throw on DBNull, while
                ' Convert.ToString reads give "". Trxnref is overwritten by dd_appno and then by
                ' appno, so the last column present wins.
                Trxnref = Dstraninfo.Tables(1).Rows(0).Item("refno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_appno") Then
                Trxnref = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_acno") Then
                ' The acno column read further down replaces this value when it exists, so dd_acno
                ' counts only when acno is absent.
                acno = Dstraninfo.Tables(1).Rows(0).Item("dd_acno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_ihno") Then
                ' A non-empty ihno selects the first notification path after the body is built.
                ' That path is taken even when Trxnref is also set.
                ihno = Dstraninfo.Tables(1).Rows(0).Item("dd_ihno")
            End If
            '' scheme_desc
            If Dstraninfo.Tables(1).Columns.Contains("scheme_desc") Then
                ' schemedesc is the scheme text in the purchase and SIP sentences. The switch,
                ' STP, redemption, SWP and pause sentences use trscheme instead.
                schemedesc = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("scheme_desc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_optiondesc") Then
                fm_optiondesc = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("fm_optiondesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_plandesc") Then
                fm_plandesc = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("fm_plandesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_mobileno") Then
                invmobile = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_mobileno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_email") Then
                invemail = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_email"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") Then
                arncode = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Distributor"))
            End If
            ' abm_name, when present, replaces agentname as the adviser name in the body.
            If Dstraninfo.Tables(1).Columns.Contains("abm_name") Then
                distname = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("abm_name"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                ' trtype is uppercased once here, and later exact-case tests against "ISIP" and
                ' "STP" depend on that. Table 1 must carry this column. Without it trtype is
                ' Nothing, and the first ToUpper call throws into the Catch.
                trtype = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("trtype")).ToUpper()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_txndttime") Then
                ' The cell is trimmed through late binding, so it must hold a string. Date.Parse
                ' reads it with the server culture, so "03/04/2024" can be read day first or month
                ' first. The output uses a 12-hour clock: 14:15 becomes "02:15:00 PM".
                Dim txndate__ As Date = Date.Parse(Dstraninfo.Tables(1).Rows(0).Item("dd_txndttime").Trim)
                txndttime = txndate__.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            End If

            If Dstraninfo.Tables(1).Columns.Contains("initiatedon") Then
                ' Pause requests keep initiatedon as stored. Other types parse it with the server
                ' culture and reformat it. Either way it overrides dd_txndttime.
                If trtype.ToUpper = "PAUS" Then
                    txndttime = Dstraninfo.Tables(1).Rows(0).Item("initiatedon")
                Else
                    Dim txndate As Date = Date.Parse(Dstraninfo.Tables(1).Rows(0).Item("initiatedon").Trim)
                    txndttime = txndate.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If

            If Dstraninfo.Tables(1).Columns.Contains("trxnvalidtill") Then
                trxnexpiry = Dstraninfo.Tables(1).Rows(0).Item("trxnvalidtill")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("arncode") Then
                arncode = Dstraninfo.Tables(1).Rows(0).Item("arncode")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("euincode") Then
                euinarn = Dstraninfo.Tables(1).Rows(0).Item("euincode")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("acno") Then
                ' This replaces any dd_acno value. acno goes to every notification call and into
                ' the X-APIHEADER header.
                acno = Dstraninfo.Tables(1).Rows(0).Item("acno")
            End If

            ' trtype is already uppercase, so a raw "add" or "Add" arrives here as "ADD" and is
            ' relabelled. From here on the purchase tests must use the relabelled text, not the
            ' code.
            If trtype.ToUpper() = "ADD" Then
                trtype = "Additional Purchase"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Scheme") Then
                ' trscheme is the source scheme named in the switch, STP, redemption, SWP and
                ' pause sentences.
                trscheme = Dstraninfo.Tables(1).Rows(0).Item("Scheme")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Pln") Then
                planname = Dstraninfo.Tables(1).Rows(0).Item("Pln")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Opt") Then
                optionname = Dstraninfo.Tables(1).Rows(0).Item("Opt")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Amount") Then
                ' Implicit conversion turns a numeric Amount into text with the server culture's
                ' format, and a DBNull here throws into the Catch.
                tramount = Dstraninfo.Tables(1).Rows(0).Item("Amount")
            End If
            'AMOUNT_UNITS
            If Dstraninfo.Tables(1).Columns.Contains("AMOUNT_UNITS") Then
                ' AmtUnits is the figure shown for switch, STP, redemption, SWP and pause. The
                ' purchase and SIP sentences show tramount or the SIP amount instead.
                AmtUnits = Dstraninfo.Tables(1).Rows(0).Item("AMOUNT_UNITS")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Amt") Then
                ' The text is read as a number. An empty value (DBNull becomes "") counts as
                ' zero. Only a positive amount replaces the Amount column.
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Amt"))) > 0 Then
                    ' The raw cell is stored, not the Val result. Val reads leading digits, so
                    ' "12abc" gives 12 and is kept as "12abc". "abc" gives 0 and leaves the Amount
                    ' value in place.
                    tramount = Dstraninfo.Tables(1).Rows(0).Item("dd_Amt")
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Units") Then
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Units"))) > 0 Then
                    ' A positive dd_Units is kept only until the Units column is read below, which
                    ' replaces it without any check.
                    dd_Units = Dstraninfo.Tables(1).Rows(0).Item("dd_Units")
                End If
            End If

            ' As with ADD, the code is uppercase by now, so a raw "new" maps to "New Purchase". A
            ' positive SIP amount read next can still relabel it.
            If trtype.ToUpper() = "NEW" Then
                trtype = "New Purchase"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") Then
                ' Val("") is 0, so a DBNull or blank SIP amount leaves trtype as already mapped
                ' and Sipamount as Nothing.
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipamount"))) > 0 Then
                    ' This check runs after the NEW mapping and replaces any trtype. A positive
                    ' SIP amount therefore always gives "New Purchase With SIP", and the SIP
                    ' sentence shows this amount. A numeric 1500 formats as "1500.00".
                    Sipamount = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0).Item("dd_sipamount"))
                    trtype = "New Purchase With SIP"
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("appno") Then
                Trxnref = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipstartdt") Then
                startdate = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipstartdt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipenddt") Then
                enddate = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipenddt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_fund") Then
                ' scheme is the first argument of every notification call, and it is joined into
                ' the X-APIHEADER header.
                scheme = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_fund"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("URN") Then
                trurn = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("URN"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("urnno") Then
                ' When both columns exist, urnno replaces URN.
                trurn = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("urnno"))
            End If
            ' When present, the PanNo column replaces the pangno argument. This value goes to
            ' checkinvtoken and to the notifications.
            If Dstraninfo.Tables(1).Columns.Contains("PanNo") Then
                pangno = Dstraninfo.Tables(1).Rows(0).Item("PanNo")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Units") Then
                ' Units is read without a positivity check, so it replaces any dd_Units value,
                ' even with zero. A DBNull here throws through the implicit conversion.
                dd_Units = Dstraninfo.Tables(1).Rows(0).Item("Units")
            End If
            ' Target scheme, plan and option are read only for SWITCH and STP. They stay Nothing
            ' otherwise.
            If trtype.ToUpper() = "SWITCH" Or trtype.ToUpper() = "STP" Then
                If Dstraninfo.Tables(1).Columns.Contains("tscheme") Then
                    tscheme = Dstraninfo.Tables(1).Rows(0).Item("tscheme")
                End If
                If Dstraninfo.Tables(1).Columns.Contains("tpln") Then
                    tplan = Dstraninfo.Tables(1).Rows(0).Item("tpln")
                End If
                If Dstraninfo.Tables(1).Columns.Contains("topt") Then
                    toption = Dstraninfo.Tables(1).Rows(0).Item("topt")
                End If
            End If
            ' subtrtype is read only for these two types. For any other type, subtrxntype stays
            ' Nothing and renders empty wherever it is used.
            If trtype.ToUpper() = "REDEMPTION" Or trtype.ToUpper() = "SWITCH" Then
                If Dstraninfo.Tables(1).Columns.Contains("subtrtype") Then
                    subtrxntype = Dstraninfo.Tables(1).Rows(0).Item("subtrtype")
                End If
            End If
            ' A Nothing string compares equal to "", so this fallback also runs when no cm_name
            ' column existed. The name is taken from cm_name, then dd_lname, then invname.
            If investorname = "" Then
                If Dstraninfo.Tables(1).Columns.Contains("dd_lname") Then
                    ' ToString gives "" for DBNull, so a null dd_lname leaves the name empty and
                    ' lets the invname fallback run.
                    investorname = Dstraninfo.Tables(1).Rows(0).Item("dd_lname").ToString()
                End If
            End If
            ' This mapping must stay after the SWITCH, STP and REDEMPTION checks above, which test
            ' the raw code. The body tests for "SIP PAUSE".
            If trtype.ToUpper() = "PAUS" Then
                trtype = "SIP PAUSE"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippausesrtdt") Then
                startdate1 = Dstraninfo.Tables(1).Rows(0).Item("sippausesrtdt")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippauseentdt") Then
                ' The pause end date is parsed with the server culture and shown as dd/MM/yyyy.
                ' The start date is used as stored.
                Dim endate__ As Date = Date.Parse(Dstraninfo.Tables(1).Rows(0).Item("sippauseentdt"))
                enddate1 = endate__.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If
            If investorname = "" Then
                If Dstraninfo.Tables(1).Columns.Contains("invname") Then
                    ' Unlike dd_lname, invname is converted implicitly, so a DBNull in this column
                    ' throws into the Catch.
                    investorname = Dstraninfo.Tables(1).Rows(0).Item("invname")
                End If
            End If
            ' When present, arncode1 wins over dd_Distributor and arncode.
            If Dstraninfo.Tables(1).Columns.Contains("arncode1") Then
                arncode = Dstraninfo.Tables(1).Rows(0).Item("arncode1")
            End If
            ' A missing Miraelogo key gives Nothing, which concatenates as empty and leaves the
            ' image with an empty source.
            AmcLogo = ConfigurationManager.AppSettings("Miraelogo")
            ' The table opened here is closed only after the signature and the optional risk line
            ' have been appended.
            body.Append("<html><body><table width='85%'><tr><td><img src='" & AmcLogo & "' /></td></tr>")
            body.Append("<tr><td>&nbsp;</td></tr>")
            ' Nothing counts as empty in this test, so a name found in none of the three columns
            ' gives the generic greeting.
            If (Not investorname = "") Then
                ' Every data value is HTML-encoded, so a name or scheme text containing < or &
                ' cannot change the markup.
                body.Append("<tr><td>Dear <b>" & HttpUtility.HtmlEncode(investorname) & " ,</b></td></tr>")
            Else
                body.Append("<tr><td>Dear <b>Investor ,</b></td></tr>")
            End If
            body.Append("<tr><td>&nbsp;</td></tr>")
            body.Append("<tr><td><br></td></tr>")
            body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia Asset Mutual Fund !!</span></td></tr>")
            body.Append("<tr><td>&nbsp;</td></tr>")

            ' These are the exact-case labels set by the mappings above. A type with no matching
            ' section gets only the greeting and the signature.
            If trtype = "New Purchase" Or trtype = "Additional Purchase" Then
                ' tramount is the positive dd_Amt value if one was found, and otherwise the Amount
                ' column. It is shown as stored, without currency formatting.
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended you to invest " & HttpUtility.HtmlEncode(tramount) & " in " & HttpUtility.HtmlEncode(schemedesc) & ".</span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you wish to invest, kindly proceed by clicking on the below link. Upon clicking the link, you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the transaction so generated for you, and upon confirmation you will be redirected to the payment gateway for requisite payment.</span></td></tr>")
                ' HtmlEncode turns & in the link into &amp;, which mail clients decode back, so
                ' query strings reach the browser intact.
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm Purchase</a></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-0000 or email to: customercare@fundhouse.example </td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")

            End If

            ' SWITCH is never relabelled, so the uppercase code is tested here. This block is a
            ' separate If and not part of the ElseIf chain that follows.
            If trtype.ToUpper() = "SWITCH" Then
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your IFA " & HttpUtility.HtmlEncode(distname) & " has recommended you to Switch Units/Amount " & HttpUtility.HtmlEncode(AmtUnits) & " from " & HttpUtility.HtmlEncode(trscheme) & " to " & HttpUtility.HtmlEncode(tscheme) & ".</span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the Switch transaction so generated for you, and kindly proceed by clicking on the below link. Upon clicking the link you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</span></td></tr>")
                ' Every section's button uses the same encoded url. Only the label text differs by
                ' type.
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm Switch</a></td></tr>")

                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>website:https://www.fundhouse.example/funds. </span>We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-0000.</td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
            End If
            ' ISIP shows the transaction amount, while "New Purchase With SIP" shows the formatted
            ' SIP amount.
            If trtype.ToUpper() = "ISIP" Or trtype = "New Purchase With SIP" Then
                ' Only the first sentence differs between the two SIP cases. The remaining rows of
                ' the section are shared.
                If trtype.ToUpper() = "ISIP" Then
                    body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended you to invest Rs. " & HttpUtility.HtmlEncode(tramount) & " in " & HttpUtility.HtmlEncode(schemedesc) & ", through the Systematic Investment route (SIP).</span></td></tr>")
                ElseIf trtype = "New Purchase With SIP" Then
                    body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended you to invest Rs. " & HttpUtility.HtmlEncode(Sipamount) & " in " & HttpUtility.HtmlEncode(schemedesc) & ", through the Systematic Investment route (SIP).</span></td></tr>")
                End If
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SIP transaction so generated for you, and kindly proceed by clicking on the below link.Upon clicking the link, you will receive an OTP on your registered Email ID / Mobile number, which will authenticate the link to proceed further.</span></td></tr>")
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm SIP</a></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-0000 or email to: customercare@fundhouse.example </td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
            ElseIf trtype.ToUpper = "STP" Then
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended you for an Systematic Transfer (STP) from " & HttpUtility.HtmlEncode(trscheme) & " to " & HttpUtility.HtmlEncode(tscheme) & " for Rs. " & HttpUtility.HtmlEncode(AmtUnits) & ". </span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the STP transaction so generated for you, and kindly proceed by clicking on the below link. Upon clicking the link you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</span></td></tr>")
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm STP</a></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features,product label,risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-0000 or email to: customercare@fundhouse.example </td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
            ElseIf trtype.ToUpper = "REDEMPTION" Then
                ' subtrxntype comes from the subtrtype column, which is read for this type and for
                ' SWITCH.
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended an Redemption for " & HttpUtility.HtmlEncode(subtrxntype) & " of " & HttpUtility.HtmlEncode(AmtUnits) & " in " & HttpUtility.HtmlEncode(trscheme) & ".</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the Redemption transaction so generated for you, and kindly proceed by clicking on the below link.</span></td></tr>")
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm Redemption</a></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision. Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-0000. </span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
            ElseIf trtype.ToUpper = "SWP" Then
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended you for an Systematic Withdrawal (SWP) for Rs. " & HttpUtility.HtmlEncode(AmtUnits) & " under " & HttpUtility.HtmlEncode(trscheme) & ". </span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SWP transaction so generated for you, and kindly proceed by clicking on the below link.</span></td></tr>")
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm SWP</a></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features,product label,risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision. Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-0000. </span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
            ElseIf trtype.ToUpper() = "SIP PAUSE" Then
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " & HttpUtility.HtmlEncode(distname) & " has recommended an SIP Pause for " & HttpUtility.HtmlEncode(subtrxntype) & " of " & HttpUtility.HtmlEncode(AmtUnits) & " in " & HttpUtility.HtmlEncode(trscheme) & ".</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SIP Pause transaction so generated for you, and kindly proceed by clicking on the below link.</span></td></tr>")
                body.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + HttpUtility.HtmlEncode(url) + "'>Confirm SIP Pause</a></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:https://www.fundhouse.example/funds .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision. Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</span></td></tr>")
                body.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-0000. </span></td></tr>")
                body.Append("<tr><td>&nbsp;</td></tr>")
            End If
            ' The signature is appended for every type, including types that matched no section.
            body.Append("<tr><td>Warm Regards,</td></tr>")
            body.Append("<tr><td>Team-Investor Relations</td></tr>")
            body.Append("<tr><td>Taltevia Asset Mutual Fund </td></tr>")
            ' The risk line is added here for types whose section lacks it. SWITCH, REDEMPTION,
            ' SWP and SIP PAUSE already carry it in their sections.
            If trtype = "New Purchase" Or trtype = "Additional Purchase" Or trtype = "ISIP" Or trtype = "New Purchase With SIP" Or trtype = "STP" Then
                body.Append("<tr><td><br><br><br><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
            End If
            body.Append("</table></body></html>")
            ' In VB string comparison, Nothing equals "", so both tests are the same.
            ' checkinvtoken runs only for a non-empty PAN.
            If (pangno <> "" Or pangno <> Nothing) Then
                ' The PAN passed here may come from the PanNo column rather than the argument. The
                ' result reaches only the notification calls, as invprof.
                invprof = checkinvtoken(pangno)
            Else
                invprof = ""
            End If
            ' String.Format returns today's "dd-MM-yyyy" unchanged because it has no placeholders,
            ' so "25-03-2024" becomes Sysdate "03-25-2024".
            Dim mDate As String() = {String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1), "-", String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0), "-", String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)}
            ' Sysdate is the date argument of every notification call. The log calls receive it
            ' with a "pk11" or "pk22" prefix.
            Dim Sysdate As String = String.Concat(mDate)
            ' ifaarn stays "" when txndttime is empty or lacks three slash-separated parts. The
            ' empty value is still passed to the log and the notifications.
            ifaarn = ""
            ' txndttime has the form "dd/MM/yyyy hh:mm:ss tt". For example, "25/03/2024 02:15:00
            ' PM" gives ifaarn "03-25-2024 02:15:00 PM", month first like Sysdate. A pause time
            ' kept as stored may not split into three parts, and ifaarn then stays "".
            If Not txndttime = "" Then
                Dim date1 As String() = txndttime.Split("/")
                If date1.Length = 3 Then
                    mDate = {txndttime.Split("/")(1), "-", txndttime.Split("/")(0), "-", txndttime.Split("/")(2)}
                    ifaarn = String.Concat(mDate)
                End If
            End If
            ''Ref Order number
            If Not ihno = "" Then
                ' The codes 200100 and pk11 mark this path in the log, and the other path logs
                ' 200200 and pk22. Both paths pass Sysdate and ifaarn with the same prefix.
                WriteLog_WithRef("200100", "pk11" + Sysdate, "pk11" + ifaarn, DateTime.Now.ToString(), "ktrack_dist_signup ", "pk11")
                ' Distflag "G" selects the RM wording, and any other value selects the distributor
                ' wording. Distflag must not be Nothing, or ToUpper throws. The RM text has a
                ' hyphen before "Ref" and the distributor text an en dash.
                If Distflag.ToUpper = "G" Then
                    ' trtype is passed twice, then as part of the text. With trtype "New Purchase"
                    ' and Trxnref "A1", the text reads "Authorisation required for RM Initiated
                    ' New Purchase Transaction - Ref A1", keeping the three spaces from the
                    ' literal.
                    Save_distnotofications(scheme, Sysdate, trtype, trtype, "Authorisation required for RM Initiated   " + trtype + " Transaction - Ref " + Trxnref, ifaarn, userid, acno, Trxnref, invprof, pangno, url, Os)
                Else
                    Save_distnotofications(scheme, Sysdate, trtype, trtype, "Authorisation required for Distributor Initiated " + trtype + " Transaction – Ref " + Trxnref, ifaarn, userid, acno, Trxnref, invprof, pangno, url, Os)

                End If
            ElseIf Not Trxnref = "" Then

                ' This path needs an empty ihno and a non-empty Trxnref. When both are empty, no
                ' log line is written and no notification is saved, but the mail is still built
                ' and sent.
                WriteLog_WithRef("200200", "pk22" + Sysdate, "pk22" + ifaarn, DateTime.Now.ToString(), "ktrack_dist_signup ", "pk22")
                Dim ttypev As String = ""
                If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                    ttypev = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("trtype")).ToUpper()
                End If
                ' By now trtype has been relabelled "SIP PAUSE", so the raw code is read again.
                ' Pause requests on this reference-number path save no notification. On the ihno
                ' path above they do.
                If Not ttypev.ToUpper() = "PAUS" Then

                    ' The Distflag rule and both wordings are the same as on the ihno path.
                    If Distflag.ToUpper = "G" Then
                        Save_distnotofications(scheme, Sysdate, trtype, trtype, "Authorisation required for RM Initiated   " + trtype + " Transaction - Ref " + Trxnref, ifaarn, userid, acno, Trxnref, invprof, pangno, url, Os)
                    Else
                        Save_distnotofications(scheme, Sysdate, trtype, trtype, "Authorisation required for Distributor Initiated " + trtype + " Transaction – Ref " + Trxnref, ifaarn, userid, acno, Trxnref, invprof, pangno, url, Os)
                    End If

                End If
            End If

            ' The CDO object is late-bound, so this file needs Option Strict Off and CDO
            ' registered on the server.
            Dim objMessage = CreateObject("CDO.Message")

            ' The transport settings are written to this message's own configuration and committed
            ' with Update before addressing and Send.
            With objMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = Username
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = Password
                .Update()
            End With
            With objMessage.Fields
                ' The header joins scheme, folio and reference. A Nothing part adds nothing to the
                ' string.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" + scheme + "_" + acno + "_" + Trxnref
                ' Update commits the custom header so that it goes out with the message.
                .Update()
            End With

            ' The sender address comes from configuration, not from Mailfrom.
            objMessage.From = MIMEText
            Dim mailarn As String = ""
            If dsinvdetails.Tables(1).Columns.Contains("cm_email") Then
                mailarn = dsinvdetails.Tables(1).Rows(0).Item("cm_email").ToString()
            End If
            ' A Nothing or empty invemail leaves the message without a To address, and the failure
            ' then surfaces at Send.
            objMessage.To = invemail
            ' The Bcc list comes straight from configuration and is added to every message this
            ' method sends.
            objMessage.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")
            ' With ENACH, the subject for ISIP names the payment mode. For every other ENACH type
            ' and every other payment mode the subject names trtype.
            If ModeofPayment = "ENACH" And trtype = "ISIP" Then
                ' With ModeofPayment "ENACH", trtype "ISIP" and Trxnref "A1", the subject reads
                ' "Authorisation required for Distributor Initiated ENACH SIP Transaction – Ref
                ' A1".
                objMessage.subject = "Authorisation required for Distributor Initiated " + ModeofPayment + " SIP Transaction – Ref " + Trxnref
            Else
                ' The subject says Distributor Initiated whatever Distflag is. Only the
                ' notification text switches to the RM wording. trtype here is the relabelled
                ' text, such as "New Purchase With SIP" or "SIP PAUSE".
                objMessage.subject = "Authorisation required for Distributor Initiated " + trtype + " Transaction – Ref " + Trxnref

            End If

            ' The body is complete at this point. Nothing more is appended after it is copied into
            ' the message.
            objMessage.htmlBody = body.ToString()

            ' attachment must not be Nothing. An empty or blank string means no attachment.
            If Not attachment.Trim() = "" Then
                ' CDO reads the file path or URL when the attachment is added. If that fails,
                ' control goes to the Catch and the mail is not sent.
                objMessage.AddAttachment(attachment)
            End If

            ' Send runs after the log line and the notification have been saved. A failed send
            ' leaves them in place, and only the error log records the failure.
            objMessage.Send()
            objMessage = Nothing
        Catch ex As Exception
            ' Exceptions are logged here and not rethrown, so a caller cannot tell from the call
            ' whether the mail went out.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "SendConfMail", userid)
        End Try
    End Function
End Class
