' Builds an HTML notification email about a transaction someone has started and sends it to that
' person's agent address. All values come from row 0 of table 1 of the two DataSets. Where several
' columns can feed one variable, the later check overwrites the earlier one, so the order of the
' checks sets which column wins. The raw transaction code in trtype is turned into a display label
' partway through, and each later check is written against the form trtype has at that point.
' Distflag "G" picks one of two wordings, senders and header prefixes. The mail goes out through
' the late-bound CDO.Message COM object, and any exception is logged and not rethrown.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Configuration
Imports System.Net.HttpWebRequest
Imports System.Net.WebRequest
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data.SqlClient
Imports System.Web.Script.Services
Imports System.Web.Services.WebService
Imports System.Text
Imports System.Xml.Serialization
Imports ClsSIDll
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Convert
Imports System.Data.OleDb
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.X509Certificates.X509Certificate2
Imports System.Web.Mail
Imports System.Net.Mime

Imports System.Security.Cryptography.Xml


Partial Public Class GetData
    ''' <summary>
    ''' Reads only the first row of table index 1 in each DataSet, so each DataSet needs at least
    ''' two tables and one row there, or the exception lands in the Catch. The url parameter is
    ''' never read. pangno can be replaced by a "panno" column before it is used.
    ''' </summary>
    Function PrepareMail_Purchase_SendToDistributor_16072020(ByVal Dstraninfo As DataSet, ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, Optional ByVal pangno As String = "", Optional ByVal Distflag As String = "") As String


        ' These are strings that start as Nothing, so any column that is absent leaves its
        ' variable Nothing. In VB, Nothing = "" is True for strings, and the later empty checks
        ' rely on that. arnno ends up holding the formatted SIP amount.
        Dim arnno, cmemailid, distributor, distname, custname, iholderno, amount, fromemail, cmmobileno, subbtype, trtype, sip_fromdate, sip_todate, searchsipmonth, amount_units, urn, SipWithPur, scheme, plan, option1, sipstartdate, sipenddate, tscheme, tplan, topt, fromno, tono, sippausedate, sipsrtdate, processdate, investoremail, cmname As String
        Dim frmEmailid, euincode As String
        Dim fundname, folio, refno, scheme_desc, fmmobileno, investoremail1, Fm_optiontype, Fm_plantype, fmagentmailid, fm_DistArnNo, agentname, Distemailid As String
        Dim strTransDate, units, trxnvalidtill As String
        Dim fdate As String
        Dim checkinvkyctoken As String

        Try

            ' Each appSettings key must exist. A missing key makes ToString throw, which is
            ' caught, so no mail is sent.
            frmEmailid = System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString()
            Distemailid = "mfspins@mail.example"
            Dim server As String = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            Dim smtpUser As String = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim smtpPwd As String = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim smtpPort As String = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpauthenticate As String = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Dim frmEmailid_NEW As String = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            Dim frmEmailid_NEW_distributor As String = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributor").ToString()
            Dim frmEmailid_NEW_distributorKboltgo As String = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            Dim msgBody As New System.Text.StringBuilder
            Dim msgBody4UserName As String = ""

            ' Investor details come from dsinvdetails first. The same fields can be overwritten by
            ' later Dstraninfo columns such as dd_mobileno, dd_email and invname.
            If dsinvdetails.Tables(1).Columns.Contains("cm_name") Then
                custname = dsinvdetails.Tables(1).Rows(0)("cm_name").ToString
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_email") Then
                investoremail1 = dsinvdetails.Tables(1).Rows(0)("cm_email").ToString
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_mobile") Then
                fmmobileno = dsinvdetails.Tables(1).Rows(0)("cm_mobile").ToString
            End If
            If Dstraninfo.Tables(1).Columns.Contains("agentname") Then
                agentname = Dstraninfo.Tables(1).Rows(0)("agentname").ToString
            End If
            ' The "email" column replaces the investor email only when acno is the string "0". A
            ' later dd_email column still wins over both sources.
            If Dstraninfo.Tables(1).Columns.Contains("acno") Then
                If Dstraninfo.Tables(1).Rows(0)("acno").ToString = "0" Then
                    If Dstraninfo.Tables(1).Columns.Contains("email") Then
                        investoremail1 = Dstraninfo.Tables(1).Rows(0)("email").ToString
                    End If
                End If
            End If
            ' The reference number takes the last of refno, dd_appno and appno that is present.
            ' appno is checked further down, so it has the highest priority.
            If Dstraninfo.Tables(1).Columns.Contains("refno") Then
                refno = CStr(Dstraninfo.Tables(1).Rows(0)("refno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_appno") Then
                refno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_appno"))
            End If
            ' The folio takes dd_acno here, and an "acno" column read later replaces it.
            If Dstraninfo.Tables(1).Columns.Contains("dd_acno") Then
                folio = CStr(Dstraninfo.Tables(1).Rows(0)("dd_acno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_ihno") Then
                iholderno = CStr(Dstraninfo.Tables(1).Rows(0)("dd_ihno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("scheme_desc") Then
                scheme_desc = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("scheme_desc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_optiondesc") Then
                Fm_optiontype = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_optiondesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_plandesc") Then
                Fm_plantype = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_plandesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_mobileno") Then
                fmmobileno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_mobileno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_email") Then
                investoremail1 = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_email"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("agentemail") Then
                fmagentmailid = Dstraninfo.Tables(1).Rows(0)("agentemail").ToString
            End If
            ' The ARN shown in the mail takes the last present of dd_Distributor, arncode and
            ' arncode1, in that order.
            If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") Then
                fm_DistArnNo = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Distributor"))
            End If
            ' abm_name replaces any agentname read earlier. The result is used both in the
            ' greeting and in the Agent Name row.
            If Dstraninfo.Tables(1).Columns.Contains("abm_name") Then
                agentname = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("abm_name"))
            End If
            ' The raw code is upper-cased here, e.g. "new" becomes "NEW". Later code calls
            ' trtype.ToUpper without a null check, so a table without this column ends in the
            ' Catch with no mail sent.
            If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                trtype = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("trtype")).ToUpper
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_txndttime") Then
                ' Parses with the current culture and rewrites in a fixed form. For example, a
                ' value read as 5 March 2021 14:07:09 becomes "05/03/2021 02:07:09 PM".
                ' Rows(0)(...).Trim is a late-bound call on the cell object.
                strTransDate = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("dd_txndttime").Trim).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' initiatedon overrides dd_txndttime. This check must run while trtype still holds the
            ' raw code "PAUS", because for that code the text is kept unparsed. The rename to "SIP
            ' Pause" happens further down.
            If Dstraninfo.Tables(1).Columns.Contains("initiatedon") Then
                If trtype.ToUpper = "PAUS" Then
                    strTransDate = Dstraninfo.Tables(1).Rows(0)("initiatedon").ToString
                Else
                    strTransDate = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("initiatedon").Trim).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("trxnvalidtill") Then
                trxnvalidtill = CStr(Dstraninfo.Tables(1).Rows(0)("trxnvalidtill"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode") Then
                fm_DistArnNo = CStr(Dstraninfo.Tables(1).Rows(0)("arncode"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("euincode") Then
                euincode = CStr(Dstraninfo.Tables(1).Rows(0)("euincode"))
            End If
            ' acno, when present, is the final folio. A value of "0" later shows as "Yet to be
            ' allotted".
            If Dstraninfo.Tables(1).Columns.Contains("acno") Then
                folio = CStr(Dstraninfo.Tables(1).Rows(0)("acno"))
            End If
            ' "ADD" becomes its display label here, so later checks against raw codes no longer
            ' match it.
            If trtype.ToUpper = "ADD" Then
                trtype = "Additional Purchase"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Scheme") Then
                scheme = CStr(Dstraninfo.Tables(1).Rows(0)("Scheme"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Pln") Then
                plan = CStr(Dstraninfo.Tables(1).Rows(0)("Pln"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Opt") Then
                option1 = CStr(Dstraninfo.Tables(1).Rows(0)("Opt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Amount") Then
                amount = CStr(Dstraninfo.Tables(1).Rows(0)("Amount"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("AMOUNT_UNITS") Then
                amount_units = CStr(Dstraninfo.Tables(1).Rows(0)("AMOUNT_UNITS"))
            End If
            ' dd_Amt replaces Amount only when it is above zero. For example, Amount "5000" and
            ' dd_Amt "0" keep 5000. An empty or DBNull cell makes CDbl throw, which ends in the
            ' Catch.
            If Dstraninfo.Tables(1).Columns.Contains("dd_Amt") Then
                If CDbl(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Amt"))) > 0 Then
                    amount = CStr(Dstraninfo.Tables(1).Rows(0)("dd_Amt"))
                End If
            End If
            ' This rename runs after the ADD rename and before the SIP check. Both renames apply
            ' only to the exact raw codes.
            If trtype.ToUpper = "NEW" Then
                trtype = "New Purchase"
            End If
            ' A positive dd_sipamount forces the label "New Purchase With SIP" whatever trtype
            ' held before. The amount is stored in arnno with two decimals, e.g. 1500 becomes
            ' "1500.00".
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") Then
                If CDbl(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))) > 0 Then
                    arnno = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))
                    trtype = "New Purchase With SIP"
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("appno") Then
                refno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipstartdt") Then
                sip_fromdate = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipstartdt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipenddt") Then
                sip_todate = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipenddt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_fund") Then
                fundname = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_fund"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("URN") Then
                urn = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("URN"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("urnno") Then
                urn = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("urnno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("panno") Then
                pangno = CStr(Dstraninfo.Tables(1).Rows(0)("panno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Units") Then
                units = CStr(Dstraninfo.Tables(1).Rows(0)("Units"))
            End If
            ' Target scheme, plan and option are read only for raw SWITCH or STP codes. These
            ' codes are never renamed, so they still match here and in the body checks.
            If trtype.ToUpper = "SWITCH" Or trtype.ToUpper = "STP" Then
                If Dstraninfo.Tables(1).Columns.Contains("tscheme") Then
                    tscheme = CStr(Dstraninfo.Tables(1).Rows(0)("tscheme"))
                End If
                If Dstraninfo.Tables(1).Columns.Contains("tpln") Then
                    tplan = CStr(Dstraninfo.Tables(1).Rows(0)("tpln"))
                End If
                If Dstraninfo.Tables(1).Columns.Contains("topt") Then
                    topt = CStr(Dstraninfo.Tables(1).Rows(0)("topt"))
                End If
            End If
            ' The sub-type is shown in brackets after the type for redemptions and switches only.
            If trtype.ToUpper = "REDEMPTION" Or trtype.ToUpper = "SWITCH" Then
                If Dstraninfo.Tables(1).Columns.Contains("subtrtype") Then
                    subbtype = CStr(Dstraninfo.Tables(1).Rows(0)("subtrtype"))
                End If
            End If
            ' This fallback also runs when cm_name was absent, since a Nothing custname compares
            ' equal to "". The invname column further down overrides every earlier source.
            If custname = "" Then
                If Dstraninfo.Tables(1).Columns.Contains("dd_lname") Then
                    custname = Dstraninfo.Tables(1).Rows(0)("dd_lname").ToString
                End If
            End If
            ' The rename must come after the initiatedon check above, which looks for the raw
            ' "PAUS". Later body checks accept both "PAUS" and "SIP Pause".
            If trtype.ToUpper = "PAUS" Then
                trtype = "SIP Pause"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippausesrtdt") Then
                sippausedate = CStr(Dstraninfo.Tables(1).Rows(0)("sippausesrtdt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippauseentdt") Then
                ' The pause end date is parsed with the current culture and shown as dd/MM/yyyy.
                ' It is held in processdate.
                processdate = DateTime.Parse(CStr(Dstraninfo.Tables(1).Rows(0)("sippauseentdt"))).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' agentmailid overrides agentemail. The result is the only To recipient of the mail.
            If Dstraninfo.Tables(1).Columns.Contains("agentmailid") Then
                fmagentmailid = CStr(Dstraninfo.Tables(1).Rows(0)("agentmailid"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("invname") Then
                custname = CStr(Dstraninfo.Tables(1).Rows(0)("invname"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode1") Then
                fm_DistArnNo = CStr(Dstraninfo.Tables(1).Rows(0)("arncode1"))
            End If

            ' Every data value is passed through HtmlEncode before it goes into the markup. The
            ' configured footer addresses are inserted as they are.
            msgBody.Append("<html><body><table width='85%' ><tr><td>Dear <b>" & HttpUtility.HtmlEncode(agentname) & " ,</b></td></tr>")
            msgBody.Append("<tr><td>&nbsp;</td></tr>")
            msgBody.Append("<tr><td><br></td></tr>")
            ' The comparison ignores case. Any value other than "G", including the default "",
            ' selects the second wording.
            If Distflag.ToUpper = "G" Then
                msgBody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix KBOLT GO Team! </span> </td></tr>")
                msgBody.Append("<tr><td>&nbsp;</td></tr>")
                msgBody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix's KBOLT GO App to initiate a transaction.</span></td></tr>")
                msgBody.Append("<tr><td>&nbsp;</td></tr>")
                msgBody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>Please note that the link sent to your investor would be active only for 24 hours, post which you may have to reinitiate the transaction for investor authorisation.</td></tr>")
                msgBody.Append("<tr><td>&nbsp;</td></tr>")
                msgBody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the transaction initiated by you:-</span></td></tr>")
                msgBody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>")
            Else
                msgBody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from JallaTix team!</span> </td></tr>")
                msgBody.Append("<tr><td>&nbsp;</td></tr>")
                msgBody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix’s distributor initiated transaction facility.</span></td></tr>")
                msgBody.Append("<tr><td>&nbsp;</td></tr>")
                msgBody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>Please note that the DIT link sent to your investor would be active only for 24 hours, post which you may have to reinitiate the transaction for investor authorisation.</td></tr>")
                msgBody.Append("<tr><td>&nbsp;</td></tr>")
                msgBody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the transaction initiated by you:-</span></td></tr>")
                msgBody.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>")
            End If


            msgBody.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" & HttpUtility.HtmlEncode(refno) & "</td></tr>")
            msgBody.Append("<tr><td> Transaction Initiated On</td><td>" & HttpUtility.HtmlEncode(strTransDate) & "</td></tr>")
            msgBody.Append("<tr><td>Agent Name</td><td>" & HttpUtility.HtmlEncode(agentname) & "</td></tr>")
            msgBody.Append("<tr><td>ARN Code</td><td>" & HttpUtility.HtmlEncode(fm_DistArnNo) & "</td></tr>")
            ' The EUIN row is left out for SWP. A missing euincode is Nothing, and Nothing <> ""
            ' is False, so it prints "NOT OPTED".
            If trtype.ToUpper <> "SWP" Then
                If euincode <> "" Then
                    msgBody.Append("<tr><td>EUIN Code</td><td>" & HttpUtility.HtmlEncode(euincode) & "</td></tr>")
                Else
                    msgBody.Append("<tr><td>EUIN Code</td><td>NOT OPTED</td></tr>")
                End If
            End If
            msgBody.Append("<tr><td>Investor Name</td><td>" & HttpUtility.HtmlEncode(custname) & "</td></tr>")
            ' Only the literal "0" gives "Yet to be allotted". A folio that was never read is
            ' Nothing, which is not equal to "0", so it prints an empty cell.
            If folio <> "0" Then
                msgBody.Append("<tr><td>Folio Number</td><td>" & HttpUtility.HtmlEncode(folio) & "</td></tr>")
            Else
                msgBody.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If


            ' Renamed labels such as "Additional Purchase" match none of the raw-code branches
            ' below. They fall through to the plain Scheme/Plan/Option and Amount rows.
            If trtype.ToUpper = "REDEMPTION" Or trtype.ToUpper = "SWITCH" Then
                msgBody.Append("<tr><td>Transaction Type</td><td>" & HttpUtility.HtmlEncode(trtype) & " ( " & HttpUtility.HtmlEncode(subbtype) & " ) </td></tr>")
            Else
                msgBody.Append("<tr><td>Transaction Type</td><td>" & HttpUtility.HtmlEncode(trtype) & "</td></tr>")
            End If

            If trtype.ToUpper = "SWITCH" Or trtype.ToUpper = "STP" Then
                msgBody.Append("<tr><td>From Scheme/Plan/Option</td><td>" & HttpUtility.HtmlEncode(scheme) & " / " & HttpUtility.HtmlEncode(plan) & " / " & HttpUtility.HtmlEncode(option1) & "</td></tr>")
                msgBody.Append("<tr><td>To Scheme/Plan/Option</td><td>" & HttpUtility.HtmlEncode(tscheme) & " / " & HttpUtility.HtmlEncode(tplan) & " / " & HttpUtility.HtmlEncode(topt) & "</td></tr>")
            Else
                ' SWP and REDEMPTION show only the source scheme. Pause shows scheme_desc with the
                ' plan description. Everything else shows scheme_desc alone.
                If trtype.ToUpper = "REDEMPTION" Or trtype.ToUpper = "SWP" Then
                    msgBody.Append("<tr><td>From Scheme/Plan/Option</td><td>" & HttpUtility.HtmlEncode(scheme) & " / " & HttpUtility.HtmlEncode(plan) & " / " & HttpUtility.HtmlEncode(option1) & "</td></tr>")

                ElseIf trtype.ToUpper = "PAUS" Or trtype.ToUpper = "SIP PAUSE" Then
                    msgBody.Append("<tr><td>Scheme/Plan</td><td>" & HttpUtility.HtmlEncode(scheme_desc) & " / " & HttpUtility.HtmlEncode(Fm_plantype) & "</td></tr>")
                Else
                    msgBody.Append("<tr><td>Scheme/Plan/Option</td><td>" & HttpUtility.HtmlEncode(scheme_desc) & "</td></tr>")
                End If

            End If
            ' Switch and redemption show amount and units. STP and SWP use AMOUNT_UNITS in place
            ' of the amount.
            If trtype.ToUpper = "SWITCH" Or trtype.ToUpper = "REDEMPTION" Then
                msgBody.Append("<tr><td>Amount/Units</td><td>Rs." & HttpUtility.HtmlEncode(amount) & " / " & HttpUtility.HtmlEncode(units) & " Units</td></tr>")
            Else
                If trtype.ToUpper = "STP" Or trtype.ToUpper = "SWP" Then
                    msgBody.Append("<tr><td>Amount/Units</td><td>Rs." & HttpUtility.HtmlEncode(amount_units) & " / " & HttpUtility.HtmlEncode(units) & " Units</td></tr>")
                Else

                    ' This is an exact, case-sensitive match on the label set above. A missing
                    ' lumpsum amount prints as "0.00" beside the SIP amount held in arnno.
                    If trtype = "New Purchase With SIP" Then
                        If amount = "" Or amount = Nothing Then
                            amount = "0.00"
                        End If
                        msgBody.Append("<tr><td>Lumpsum Amount</td><td>Rs." & HttpUtility.HtmlEncode(amount) & " /- </td></tr>")
                        msgBody.Append("<tr><td>SIP Amount</td><td>Rs." & HttpUtility.HtmlEncode(arnno) & " /- </td></tr>")

                    Else
                        If trtype.ToUpper = "ISIP" Then
                            msgBody.Append("<tr><td>SIP Amount</td><td>Rs." & HttpUtility.HtmlEncode(amount) & " /- </td></tr>")
                        Else
                            msgBody.Append("<tr><td>Amount</td><td>Rs." & HttpUtility.HtmlEncode(amount) & " /- </td></tr>")
                        End If
                    End If
                End If
            End If

            ' SIP dates and the URN are printed as read from the row, with no date parsing.
            If trtype.ToUpper = "ISIP" Or trtype = "New Purchase With SIP" Then
                msgBody.Append("<tr><td>SIP Start Date</td><td>" & HttpUtility.HtmlEncode(sip_fromdate) & "</td></tr>")
                msgBody.Append("<tr><td>SIP End Date</td><td>" & HttpUtility.HtmlEncode(sip_todate) & "</td></tr>")

                msgBody.Append("<tr><td>URN Number</td><td>" & HttpUtility.HtmlEncode(urn) & "</td></tr>")
            End If
            If trtype.ToUpper = "PAUS" Or trtype = "SIP Pause" Then
                msgBody.Append("<tr><td>SIP Pause Start Date</td><td>" & HttpUtility.HtmlEncode(sippausedate) & "</td></tr>")
                msgBody.Append("<tr><td>SIP Pause End Date</td><td>" & HttpUtility.HtmlEncode(processdate) & "</td></tr>")
            End If


            msgBody.Append("<tr><td>Investor Contact Details</td><td>" & HttpUtility.HtmlEncode(investoremail1) & "</td></tr>")

            If Distflag.ToUpper = "G" Then
                ' The closing tags here end the inner details table. The footer rows then go into
                ' the outer table, which is closed after the branch.
                msgBody.Append("</table><tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at " & frmEmailid_NEW_distributorKboltgo & " for further assistance. </span> </td></tr></table>")
                msgBody.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                msgBody.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                msgBody.Append("<tr><td><br><br><br> Regards,</td></tr>")
                msgBody.Append("<tr><td><br><br> KBOLT GO Team </td></tr>")
                msgBody.Append("<tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & frmEmailid_NEW_distributorKboltgo & " for further assistance.</span> </td></tr>")
            Else
                msgBody.Append("</table><tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at " & frmEmailid & " for further assistance. </span> </td></tr></table>")
                msgBody.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                msgBody.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                msgBody.Append("<tr><td><br><br><br> Regards,</td></tr>")
                msgBody.Append("<tr><td><br><br> JallaTix team </td></tr>")
                msgBody.Append("<tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " & frmEmailid_NEW_distributor & " for further assistance.</span> </td></tr>")
            End If


            msgBody.Append("</table></body></html>")

            ' In VB both comparisons treat Nothing as "", so checkinvtoken is called only for a
            ' non-empty PAN. That PAN may come from the panno column rather than the argument.
            If pangno <> "" Or pangno <> Nothing Then
                checkinvkyctoken = checkinvtoken(pangno)
            Else
                checkinvkyctoken = ""
            End If

            ' Today's date, written month first, e.g. "03-05-2021".
            fdate = Now.Date.ToString("MM-dd-yyyy", System.Globalization.CultureInfo.InvariantCulture)

            ' sdate swaps the first two slash-separated parts of the transaction date. For
            ' example, "05/03/2021 02:07:09 PM" splits into three parts and becomes "03-05-2021
            ' 02:07:09 PM". A raw pause date without exactly two slashes leaves sdate as "".
            Dim sdate = ""
            If strTransDate <> "" Then
                Dim split As String() = strTransDate.Split("/")
                If split.Length = 3 Then
                    sdate = strTransDate.Split("/")(1) & "-" & strTransDate.Split("/")(0) & "-" & strTransDate.Split("/")(2)
                End If
            End If

            ' CreateObject late-binds the COM component, so the host machine must have CDO
            ' registered or this line throws into the Catch.
            Dim CdoMessage = CreateObject("CDO.Message")

            ' The server, port, send method, authentication mode and credentials all come from
            ' appSettings. Update commits them to the configuration before the message is sent.
            With CdoMessage.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = server
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUser
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPwd
                .Update()
            End With
            With CdoMessage.Fields


                ' The custom header joins a brand prefix with fund, folio and reference. For
                ' example, fund "F1", folio "123" and ref "R9" give "..._F1_123_R9", and values
                ' that were never read add empty segments.
                If Distflag.ToUpper = "G" Then
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "KboltGo_PrepareMailPurchaseDistributor_" & fundname & "_" & folio & "_" & refno

                Else
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "JallaTix_PrepareMailPurchaseDistributor_" & fundname & "_" & folio & "_" & refno

                End If
                .Update()
            End With

            ' The sender depends on the same flag that chose the body wording. The "G" sender is
            ' also the address quoted in that footer.
            If Distflag.ToUpper = "G" Then
                CdoMessage.From = frmEmailid_NEW_distributorKboltgo
            Else
                CdoMessage.From = frmEmailid_NEW
            End If
            Dim toad As String = ""
            CdoMessage.To = (fmagentmailid)
            ' A fixed blind-copy list of three addresses is sent with every mail, whatever the
            ' flag.
            CdoMessage.bcc = "api.alerts@mail.example,qa.testing@mail.example,email.triggers@mail.example"
            If Distflag.ToUpper = "G" Then
                ' The subject uses trtype after renaming, e.g. "Additional Purchase" rather than
                ' "ADD", with the reference number appended.
                CdoMessage.subject = "RM Initiated  " & trtype & " Transaction - Ref :  " & refno
            Else
                CdoMessage.subject = "Distributor Initiated " & trtype & " Transaction – Ref : " & refno
            End If
            CdoMessage.htmlBody = msgBody.ToString()
            ' The attachment is added only when the string is not blank after trimming. The
            ' argument must not be Nothing, since Trim is called on it directly.
            If attachment.Trim <> "" Then

                CdoMessage.AddAttachment(attachment)
            End If
            ' Send runs synchronously inside the Try, so SMTP failures are logged below rather
            ' than reaching the caller.
            CdoMessage.Send()
            CdoMessage = Nothing


        Catch ex As Exception
            ' Every failure along the path ends here: missing config, missing tables or columns,
            ' parse errors or send errors. The message, source, timestamp, the fixed tag
            ' "SendConfMail" and the caller's userid are passed to WriteLog, and nothing is
            ' rethrown.
            WriteLog(ex.Message, ex.Source, Now.ToString, "SendConfMail", userid)
        End Try

    End Function

End Class
