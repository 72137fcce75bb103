' Builds an HTML email that asks an investor to confirm a transaction re-initiated on their
' behalf, records a distributor notification for it, and sends the email through the platform's
' CDO messaging component. Every value is read from the first row of table 1 of the two DataSets.
' Where several columns can supply the same value, the one read later wins. The raw trtype is
' turned into a display label, and that label chooses the body text, the notification text and the
' subject. The confirm link built from url appears in the body and is also handed to
' Save_distnotofications. SMTP settings come from application settings, and any exception is
' logged through WriteLog rather than raised to the caller.
Imports System.Configuration
Imports System.Net
Imports System.Text

Partial Public Class GetData

    ''' <summary>
    ''' Expects Tables(1) of both DataSets to exist and to hold at least one row, because Rows(0) is
    ''' read with no row-count check. An empty table raises an exception, which the Catch below
    ''' logs, and no mail is sent. attachment is a file path; a blank path means no attachment.
    ''' Distflag "G" (in any case) chooses the RM wording of the notification text. pangno can be
    ''' replaced by the PanNo column before it is used.
    ''' </summary>
    Public Function PrepareMail_TalteviaDIT_Inv_Reinitiate(Dstraninfo As DataSet, dsinvdetails As System.Data.DataSet, attachment As String, userid As String, url As String, ByVal pangno As String, Os As String, Distflag As String, otp As String) As String

        ' None of these locals has an initializer, so each stays Nothing when its source column is
        ' absent. String concatenation and the = "" comparisons below treat Nothing as an empty
        ' string.
        Dim newBody As String
        Dim folionumber As String
        Dim accno As String
        Dim dividendopt_to As String
        Dim schemename As String

        Dim invname As String
        Dim invmail As String
        Dim invmobile As String
        Dim distbranch As String
        Dim secid As String
        Dim TransType As String
        Dim Amount As String
        Dim PayRefNo As String
        Dim processingdate As String
        Dim trxnvalidtill As String
        Dim arncode As String
        Dim euincode As String
        Dim srcfolio As String
        Dim fm_optiondesc As String
        Dim fm_plandesc As String
        Dim curr_pln As String
        Dim scheme_desc As String
        Dim subtrantype As String
        Dim urn_no As String
        Dim Units As String
        Dim dd_units As String
        Dim mailbody As StringBuilder
        Dim tscheme As String
        Dim tpln As String
        Dim topt As String
        Dim pausesrtdt As String
        Dim pauseentdt As String
        Dim Smtpserver As String
        Dim smtpUserName As String
        Dim smtpPassword As String
        Dim smtpserverport As String
        Dim sendusing As String
        Dim smtpauthenticate As String
        Dim Fromemailid As String
        Dim sipdate As String
        Dim sipamt As String
        Dim sipperiod As String
        Dim logstring As String
        Dim rmname As String
        Dim bccmailids As String
        Dim imgpath As String
        Dim inwordbankname As String

        Try
            bccmailids = "pins@registrar.example"
            ' ToString is called on each setting, so a missing key raises NullReferenceException
            ' into the Catch before any mail is built.
            Smtpserver = ConfigurationManager.AppSettings("Server").ToString()
            smtpUserName = ConfigurationManager.AppSettings("smtpUserName").ToString()
            smtpPassword = ConfigurationManager.AppSettings("smtpPassword").ToString()
            smtpserverport = ConfigurationManager.AppSettings("smtpserverport").ToString()
            sendusing = ConfigurationManager.AppSettings("sendusing").ToString()
            smtpauthenticate = ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            Fromemailid = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            mailbody = New StringBuilder()
            secid = ""
            rmname = ""
            ' Only row 0 is read; any further rows in the table are ignored.
            If (Dstraninfo.Tables(1).Columns.Contains("rmname") = True) Then
                rmname = Dstraninfo.Tables(1).Rows(0)("rmname").ToString()
            End If
            ' The ModeofPayment value is used only when choosing the mail subject near the end of
            ' the method.
            If (Dstraninfo.Tables(1).Columns.Contains("ModeofPayment") = True) Then
                inwordbankname = Dstraninfo.Tables(1).Rows(0)("ModeofPayment").ToString()
            End If

            ' Investor details from dsinvdetails come first; the transaction table can overwrite
            ' name, mail and mobile further down.
            If (dsinvdetails.Tables(1).Columns.Contains("cm_name") = True) Then
                invname = dsinvdetails.Tables(1).Rows(0)("cm_name").ToString()
            End If
            If (dsinvdetails.Tables(1).Columns.Contains("cm_email") = True) Then
                invmail = dsinvdetails.Tables(1).Rows(0)("cm_email").ToString()
            End If
            If (dsinvdetails.Tables(1).Columns.Contains("cm_mobile") = True) Then
                invmobile = dsinvdetails.Tables(1).Rows(0)("cm_mobile").ToString()
            End If

            ' agentname is a first guess for the advisor name shown in the body; abm_name below
            ' replaces it when present.
            If (Dstraninfo.Tables(1).Columns.Contains("agentname") = True) Then
                distbranch = Dstraninfo.Tables(1).Rows(0)("agentname").ToString()
            End If
            ' When acno is the text "0", the transaction row's email column replaces the cm_email
            ' address. dd_email, if present, still overrides both.
            If (Dstraninfo.Tables(1).Columns.Contains("acno") = True) Then
                If (Dstraninfo.Tables(1).Rows(0)("acno").ToString() = "0") Then
                    If (Dstraninfo.Tables(1).Columns.Contains("email") = True) Then
                        invmail = Dstraninfo.Tables(1).Rows(0)("email").ToString()
                    End If
                End If
            End If

            ' PayRefNo is filled in the order refno, then dd_appno, then appno further down. The
            ' last column present wins. For example, a row with both refno and appno ends with the
            ' appno value.
            If (Dstraninfo.Tables(1).Columns.Contains("refno") = True) Then
                PayRefNo = CType(Dstraninfo.Tables(1).Rows(0)("refno"), String)
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_appno") = True) Then
                PayRefNo = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_appno"))
            End If
            ' dd_acno gives accno only until the acno column read below overwrites it.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_acno") = True) Then
                accno = CType(Dstraninfo.Tables(1).Rows(0)("dd_acno"), String)
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_ihno") = True) Then
                folionumber = CType(Dstraninfo.Tables(1).Rows(0)("dd_ihno"), String)
            End If

            If (Dstraninfo.Tables(1).Columns.Contains("scheme_desc") = True) Then
                scheme_desc = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("scheme_desc"))
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("fm_optiondesc") = True) Then
                fm_optiondesc = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_optiondesc"))
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("fm_plandesc") = True) Then
                fm_plandesc = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_plandesc"))
            End If
            ' dd_mobileno overrides the mobile taken from the investor DataSet.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_mobileno") = True) Then
                invmobile = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_mobileno"))
            End If
            ' dd_email becomes the final To address whenever the column exists, even when its
            ' value is empty.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_email") = True) Then
                invmail = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_email"))
            End If
            ' The advisor code is filled in the order dd_Distributor, then arncode, then arncode1,
            ' each later column overriding the earlier one.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") = True) Then
                arncode = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Distributor"))
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("abm_name") = True) Then
                distbranch = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("abm_name"))
            End If
            ' trtype is uppercased once here, so every later label check can compare against
            ' upper-case literals such as "ADD", "NEW", "SWITCH" and "PAUS".
            If (Dstraninfo.Tables(1).Columns.Contains("trtype") = True) Then
                TransType = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("trtype")).ToUpper()
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_txndttime") = True) Then
                ' DateTime.Parse uses the current culture to read the value, while the output is
                ' formatted with InvariantCulture. A time of 14:05:09 comes out as "dd/MM/yyyy
                ' 02:05:09 PM".
                Dim statdate As DateTime = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("dd_txndttime").Trim)
                processingdate = statdate.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' initiatedon, when present, replaces the dd_txndttime result. This test must run
            ' before PAUS is renamed to "SIP PAUSE" below, or the raw-copy branch would never
            ' match. The ToUpper call also needs TransType to be set, so a row without a trtype
            ' column raises NullReferenceException here and falls into the Catch.
            If (Dstraninfo.Tables(1).Columns.Contains("initiatedon") = True) Then
                If (TransType.ToUpper() = "PAUS") Then
                    ' For a pause the value is kept exactly as stored, with no parsing. The date
                    ' reformatting near the end only handles it if it has exactly two "/"
                    ' separators.
                    processingdate = Dstraninfo.Tables(1).Rows(0)("initiatedon")

                Else
                    Dim statdate As DateTime = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("initiatedon").Trim)
                    processingdate = statdate.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)


                End If
            End If
            ' These direct assignments convert Object to String implicitly. A DBNull cell raises
            ' InvalidCastException into the Catch, whereas the Convert.ToString reads above yield
            ' an empty string.
            If (Dstraninfo.Tables(1).Columns.Contains("trxnvalidtill") = True) Then
                trxnvalidtill = Dstraninfo.Tables(1).Rows(0)("trxnvalidtill")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("arncode") = True) Then
                arncode = Dstraninfo.Tables(1).Rows(0)("arncode")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("euincode") = True) Then
                euincode = Dstraninfo.Tables(1).Rows(0)("euincode")
            End If
            ' acno, when present, replaces the dd_acno value as the account number passed to
            ' notifications and the mail header.
            If (Dstraninfo.Tables(1).Columns.Contains("acno") = True) Then
                accno = Dstraninfo.Tables(1).Rows(0)("acno")
            End If
            ' Renames the raw code to its display label. The body branches below compare against
            ' the label, not the code.
            If (TransType.ToUpper() = "ADD") Then
                TransType = "Additional Purchase"
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("Scheme") = True) Then
                schemename = Dstraninfo.Tables(1).Rows(0)("Scheme")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("Pln") = True) Then
                curr_pln = Dstraninfo.Tables(1).Rows(0)("Pln")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("Opt") = True) Then
                dividendopt_to = Dstraninfo.Tables(1).Rows(0)("Opt")
            End If
            ' Amount starts from the Amount column; a positive dd_Amt then replaces it.
            If (Dstraninfo.Tables(1).Columns.Contains("Amount") = True) Then
                Amount = Dstraninfo.Tables(1).Rows(0)("Amount")
            End If
            ' Units from AMOUNT_UNITS is the quantity shown in the Switch, STP, Redemption, SWP
            ' and SIP Pause texts.
            If (Dstraninfo.Tables(1).Columns.Contains("AMOUNT_UNITS") = True) Then
                Units = Dstraninfo.Tables(1).Rows(0)("AMOUNT_UNITS")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_Amt") = True) Then
                ' The text is read as a number for this comparison; an empty (null) value counts
                ' as zero. Zero or a negative value keeps the Amount read before.
                If (Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Amt"))) > 0) Then
                    Amount = Dstraninfo.Tables(1).Rows(0)("dd_Amt")
                End If
            End If

            ' dd_units from dd_Units can still be replaced by the plain Units column read further
            ' down, which has no positive check.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_Units") = True) Then
                If (Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Units"))) > 0) Then
                    dd_units = Dstraninfo.Tables(1).Rows(0)("dd_Units")
                End If
            End If

            If (TransType.ToUpper() = "NEW") Then
                TransType = "New Purchase"
            End If
            ' A positive dd_sipamount relabels the transaction as "New Purchase With SIP" whatever
            ' trtype said, including ISIP or Switch. For example, a numeric value of 1500 gives
            ' sipamt "1500.00". If the cell holds text such as "1500", the {0:0.00} format is
            ' ignored and the text stays "1500".
            If (Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") = True) Then
                If (Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))) > 0) Then
                    sipamt = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))
                    TransType = "New Purchase With SIP"
                End If
            End If
            ' appno is the last PayRefNo source, so it beats both refno and dd_appno when present.
            If (Dstraninfo.Tables(1).Columns.Contains("appno") = True) Then
                PayRefNo = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("appno"))
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_sipstartdt") = True) Then
                sipdate = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipstartdt"))
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("dd_sipenddt") = True) Then
                sipperiod = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipenddt"))
            End If
            ' srcfolio (from dd_fund) is the first argument of every notification call and part of
            ' the mail header.
            If (Dstraninfo.Tables(1).Columns.Contains("dd_fund") = True) Then
                srcfolio = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_fund"))
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("URN") = True) Then
                urn_no = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("URN"))
            End If
            ' urnno is read after URN, so it wins if both columns are present.
            If (Dstraninfo.Tables(1).Columns.Contains("urnno") = True) Then
                urn_no = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("urnno"))
            End If
            ' Overwrites the pangno parameter. The token lookup and notifications below then use
            ' the table's value.
            If (Dstraninfo.Tables(1).Columns.Contains("PanNo") = True) Then
                pangno = Dstraninfo.Tables(1).Rows(0)("PanNo")
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("Units") = True) Then
                dd_units = Dstraninfo.Tables(1).Rows(0)("Units")
            End If

            ' Target scheme, plan and option are read only for Switch and STP; for other types
            ' they stay Nothing.
            If (TransType.ToUpper() = "SWITCH" Or TransType.ToUpper() = "STP") Then
                If (Dstraninfo.Tables(1).Columns.Contains("tscheme") = True) Then
                    tscheme = Dstraninfo.Tables(1).Rows(0)("tscheme")
                End If

                If (Dstraninfo.Tables(1).Columns.Contains("tpln") = True) Then
                    tpln = Dstraninfo.Tables(1).Rows(0)("tpln")
                End If
                If (Dstraninfo.Tables(1).Columns.Contains("topt") = True) Then
                    topt = Dstraninfo.Tables(1).Rows(0)("topt")
                End If

            End If

            ' subtrtype is read only when the label is Redemption or Switch.
            If (TransType.ToUpper() = "REDEMPTION" Or TransType.ToUpper() = "SWITCH") Then
                If (Dstraninfo.Tables(1).Columns.Contains("subtrtype") = True) Then
                    subtrantype = Dstraninfo.Tables(1).Rows(0)("subtrtype")
                End If
            End If

            ' An empty or missing cm_name (Nothing compares equal to "") falls back to dd_lname,
            ' and then to the invname column below.
            If (invname = "") Then
                If (Dstraninfo.Tables(1).Columns.Contains("dd_lname") = True) Then
                    invname = Dstraninfo.Tables(1).Rows(0)("dd_lname").ToString
                End If
            End If
            ' The rename happens only after the initiatedon handling above has used the raw "PAUS"
            ' code. The notification step near the end therefore re-reads trtype to recognise a
            ' pause.
            If (TransType.ToUpper() = "PAUS") Then
                TransType = "SIP PAUSE"
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("sippausesrtdt") = True) Then
                pausesrtdt = Dstraninfo.Tables(1).Rows(0)("sippausesrtdt")
            End If

            If (Dstraninfo.Tables(1).Columns.Contains("sippauseentdt") = True) Then
                ' Parsed with the current culture and written back as dd/MM/yyyy with no time
                ' part.
                Dim statdate As DateTime = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("sippauseentdt"))
                pauseentdt = statdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            End If
            If (invname = "") Then
                If (Dstraninfo.Tables(1).Columns.Contains("invname") = True) Then
                    invname = Dstraninfo.Tables(1).Rows(0)("invname")
                End If
            End If
            If (Dstraninfo.Tables(1).Columns.Contains("arncode1") = True) Then
                arncode = Dstraninfo.Tables(1).Rows(0)("arncode1")
            End If
            ' Values placed inside the HTML body are encoded so that characters such as < or &
            ' show as text; "A & B" becomes "A &amp; B". Identifiers used only in the notification
            ' calls, log calls and mail header are left as they are.
            invname = WebUtility.HtmlEncode(invname)
            distbranch = WebUtility.HtmlEncode(distbranch)
            Amount = WebUtility.HtmlEncode(Amount)
            sipamt = WebUtility.HtmlEncode(sipamt)
            scheme_desc = WebUtility.HtmlEncode(scheme_desc)
            schemename = WebUtility.HtmlEncode(schemename)
            tscheme = WebUtility.HtmlEncode(tscheme)
            Units = WebUtility.HtmlEncode(Units)
            subtrantype = WebUtility.HtmlEncode(subtrantype)
            ' The URL sits inside a single-quoted href. Encoding turns quotes into entities so
            ' they cannot end the attribute, and & becomes &amp;, which mail clients decode back.
            Dim hrefurl As String = WebUtility.HtmlEncode(url)
            ' This setting is read without ToString, so a missing key leaves imgpath Nothing and
            ' the img src is simply empty.
            imgpath = ConfigurationManager.AppSettings("Miraelogo")
            mailbody.Append("<html><body><table width='85%'><tr><td><img src='" + imgpath + "' /></td></tr>")
            mailbody.Append("<tr><td>&nbsp;</td></tr>")
            ' Falls back to the generic "Investor" greeting when no name was found in any of the
            ' three name columns.
            If (invname <> "") Then

                mailbody.Append("<tr><td>Dear <b>" + invname + " ,</b></td></tr>")
            Else

                mailbody.Append("<tr><td>Dear <b>Investor ,</b></td></tr>")
            End If

            mailbody.Append("<tr><td>&nbsp;</td></tr>")
            mailbody.Append("<tr><td><br></td></tr>")
            mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia Asset Mutual Fund !!</span></td></tr>")
            mailbody.Append("<tr><td>&nbsp;</td></tr>")
            ' Exactly one branch adds the body text for the label. A label that matches none of
            ' them, such as an unmapped trtype, produces a mail with only the greeting and the
            ' closing lines. New Purchase and Additional Purchase share this text, which shows
            ' Amount and scheme_desc.
            If (TransType = "New Purchase" Or TransType = "Additional Purchase") Then
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended you to invest " + Amount + " in " + scheme_desc + ".</span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")

                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you wish to invest, kindly proceed by clicking on the below link. Upon clicking the link, you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the transaction so generated for you, and upon confirmation you will be redirected to the payment gateway for requisite payment.</span></td></tr>")

                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm Purchase</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:" + "https://www.fundhouse.example/funds" + " .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-000 or email to: customercare@fundhouse.example </td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")
            ElseIf (TransType.ToUpper() = "SWITCH") Then
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your IFA " + distbranch + " has recommended you to Switch Units/Amount " + Units + " from " + schemename + " to " + tscheme + ".</span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the Switch transaction so generated for you, and kindly proceed by clicking on the below link. Upon clicking the link you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</span></td></tr>")
                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm Switch</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>website:" + "https://www.fundhouse.example/funds" + ". </span>We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-000.</td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")

            ElseIf (TransType.ToUpper() = "ISIP" Or TransType = "New Purchase With SIP") Then
                If (TransType.ToUpper() = "ISIP") Then
                    mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended you to invest Rs. " + Amount + " in " + scheme_desc + ", through the Systematic Investment route (SIP).</span></td></tr>")
                ElseIf (TransType = "New Purchase With SIP") Then
                    mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended you to invest Rs. " + sipamt + " in " + scheme_desc + ", through the Systematic Investment route (SIP).</span></td></tr>")
                End If
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SIP transaction so generated for you, and kindly proceed by clicking on the below link.Upon clicking the link, you will receive an OTP on your registered Email ID / Mobile number, which will authenticate the link to proceed further.</span></td></tr>")

                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm SIP</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:" + "https://www.fundhouse.example/funds" + " .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-000 or email to: customercare@fundhouse.example </td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")

            ElseIf (TransType.ToUpper() = "STP") Then
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended you for an Systematic Transfer (STP) from " + schemename + " to " + tscheme + " for Rs. " + Units + ". </span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the STP transaction so generated for you, and kindly proceed by clicking on the below link. Upon clicking the link you will receive an OTP on your registered mobile number, which will authenticate the link to proceed further.</span></td></tr>")
                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm STP</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features,product label,risk factors, etc. please visit the following link on the AMC website:" + "https://www.fundhouse.example/funds" + " We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision.</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-000 or email to: customercare@fundhouse.example </td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")

            ElseIf (TransType.ToUpper() = "REDEMPTION") Then
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended an Redemption for " + subtrantype + " of " + Units + " in " + schemename + ".</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the Redemption transaction so generated for you, and kindly proceed by clicking on the below link.</span></td></tr>")
                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm Redemption</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:" + "https://www.fundhouse.example/funds" + " .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision. Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-000. </span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")


                '***************** SWP Mail*********************************************
            ElseIf (TransType.ToUpper() = "SWP") Then
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended you for an Systematic Withdrawal (SWP) for Rs. " + Units + " under " + schemename + ". </span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SWP transaction so generated for you, and kindly proceed by clicking on the below link.</span></td></tr>")
                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm SWP</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features,product label,risk factors, etc. please visit the following link on the AMC website:" + "https://www.fundhouse.example/funds" + " .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision. Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-000. </span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")

                ' ***************Pause Mail***********************************************
            ElseIf (TransType.ToUpper() = "SIP PAUSE") Then
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Your Financial Advisor " + distbranch + " has recommended an SIP Pause for " + subtrantype + " of " + Units + " in " + schemename + ".</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We request you to check the details and the credentials of the SIP Pause transaction so generated for you, and kindly proceed by clicking on the below link.</span></td></tr>")
                mailbody.Append("<tr><td align='center'><a style='display: block; width: 150px; height: 25px; background: #f58220; padding: 10px; text-align: center; border-radius: 5px; color: white; font-weight: bold;text-decoration: none !important;' href='" + hrefurl + "'>Confirm SIP Pause</a></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>For more detailed information like features, product label, risk factors, etc. please visit the following link on the AMC website:" + "https://www.fundhouse.example/funds" + " .We also request you to go through the Scheme Information Document of respective schemes and consult your financial advisor before making the investment decision. Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Should you have any query or require assistance, please do not hesitate to contact us.</span></td></tr>")
                mailbody.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Alternatively, you can also email us at customercare@fundhouse.example or call our Toll Free number at 1800-000-000. </span></td></tr>")
                mailbody.Append("<tr><td>&nbsp;</td></tr>")
            End If

            ' The signature block is appended for every label, including ones that matched no
            ' branch.
            mailbody.Append("<tr><td>Warm Regards,</td></tr>")
            mailbody.Append("<tr><td>Team-Investor Relations</td></tr>")
            mailbody.Append("<tr><td>Taltevia Asset Mutual Fund </td></tr>")

            ' The risk footer is added only for labels whose branch lacks one; the Switch,
            ' Redemption, SWP and SIP Pause texts already contain the market-risk sentence. The
            ' comparison is case-sensitive, which works for "ISIP" and "STP" because trtype was
            ' uppercased on read.
            If (TransType = "New Purchase" Or TransType = "Additional Purchase" Or TransType = "ISIP" Or TransType = "New Purchase With SIP" Or TransType = "STP") Then
                mailbody.Append("<tr><td><br><br><br><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
            End If
            mailbody.Append("</table></body></html>")

            ' Both tests amount to "pangno is non-empty", because VB compares Nothing as an empty
            ' string. The checkinvtoken result is passed through to the notification calls as
            ' logstring.
            If (pangno <> "" Or pangno <> Nothing) Then

                logstring = checkinvtoken(pangno)

            Else
                logstring = ""
            End If

            ' String.Format gets the dd-MM-yyyy text as its format string; that text has no
            ' placeholders, so it comes back unchanged and the "MM/dd/yyyy" argument is not used.
            ' Splitting on "-" and reordering parts 1, 0, 2 turns today's dd-MM-yyyy into
            ' MM-dd-yyyy.
            Dim todayParts As String() = {String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1), "-", String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0), "-", String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)}
            Dim todayMmDdYyyy As String = String.Join(Nothing, todayParts)
            Dim txndatetimenew As String = ""
            If (processingdate <> "") Then

                ' A processingdate of "dd/MM/yyyy hh:mm:ss tt" splits into three parts, and the
                ' reorder gives "MM-dd-yyyy hh:mm:ss tt". Any other shape, such as a raw pause
                ' date with a different separator count, leaves txndatetimenew empty.
                Dim teststring As String() = processingdate.Split("/")
                If (teststring.Length = 3) Then
                    Dim processingDateParts As String() = {processingdate.Split("/")(1), "-", processingdate.Split("/")(0), "-", processingdate.Split("/")(2)}
                    txndatetimenew = String.Join(Nothing, processingDateParts)
                End If


            End If
            ' A non-empty folio (dd_ihno) always records a notification. Otherwise a non-empty
            ' PayRefNo does so for any type except a pause. With neither value, nothing is logged
            ' or notified, but the mail is still sent.
            If (folionumber <> "") Then
                Call WriteLog_WithRef("200100", "pk11" & todayMmDdYyyy, "pk11" & txndatetimenew, Date.Now.ToString(), "ktrack_dist_signup ", "pk11")
                If (Distflag.ToUpper() = "G") Then
                    ' The label is passed twice, along with today's and the transaction's
                    ' MM-dd-yyyy strings. The "G" text uses a hyphen before "Ref" and the other
                    ' text uses an en dash.
                    Save_distnotofications(srcfolio, todayMmDdYyyy, TransType, TransType, "Authorisation required for RM Initiated   " & TransType & " Transaction - Ref " & PayRefNo, txndatetimenew, userid, accno, PayRefNo, logstring, pangno, url, Os)
                Else
                    Save_distnotofications(srcfolio, todayMmDdYyyy, TransType, TransType, "Authorisation required for Distributor Initiated " & TransType & " Transaction – Ref " & PayRefNo, txndatetimenew, userid, accno, PayRefNo, logstring, pangno, url, Os)
                End If
            ElseIf (PayRefNo <> "") Then
                Call WriteLog_WithRef("200200", "pk22" & todayMmDdYyyy, "pk22" & txndatetimenew, Date.Now.ToString(), "ktrack_dist_signup ", "pk22")
                Dim reinitiate1 As String = ""
                ' trtype is read again because TransType may already hold "SIP PAUSE" rather than
                ' the raw code.
                If (Dstraninfo.Tables(1).Columns.Contains("trtype") = True) Then
                    reinitiate1 = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("trtype")).ToUpper()
                End If
                If (reinitiate1.ToUpper() <> "PAUS") Then
                    If (Distflag.ToUpper() = "G") Then
                        Save_distnotofications(srcfolio, todayMmDdYyyy, TransType, TransType, "Authorisation required for RM Initiated   " & TransType & " Transaction - Ref " & PayRefNo, txndatetimenew, userid, accno, PayRefNo, logstring, pangno, url, Os)
                    Else
                        Save_distnotofications(srcfolio, todayMmDdYyyy, TransType, TransType, "Authorisation required for Distributor Initiated " & TransType & " Transaction – Ref " & PayRefNo, txndatetimenew, userid, accno, PayRefNo, logstring, pangno, url, Os)
                    End If
                End If
            End If

            ' CreateObject gives a late-bound COM object, which needs CDO to be registered on the
            ' machine. Its members are resolved at run time, so a misspelt member name only fails
            ' when that line runs.
            Dim mail As Object = CreateObject("CDO.Message")
            ' The server, port, send method, authentication flag and credentials from application
            ' settings are written into the message configuration; Update commits them before
            ' sending.
            With mail.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpserverport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpauthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With
            With mail.Fields
                ' The custom header joins srcfolio, accno and PayRefNo with underscores. A Nothing
                ' part adds nothing, so missing values leave adjacent underscores.
                .Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" & srcfolio & "_" & accno & "_" & PayRefNo
                .Update()
            End With
            '-----------------objects---------------------------------------------
            mail.From = Fromemailid

            Dim ccaddr As String = ""
            If (dsinvdetails.Tables(1).Columns.Contains("cm_email") = True) Then
                ccaddr = dsinvdetails.Tables(1).Rows(0)("cm_email").ToString()
            End If
            ' invmail is whichever address won the override chain above: dd_email first, then
            ' email when acno is "0", then cm_email.
            mail.To = invmail
            ' The blind-copy list comes from application settings.
            mail.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")

            ' For ENACH payments the subject naming the payment mode and SIP is set only for ISIP.
            ' Every other type and payment mode uses the generic subject.
            If (inwordbankname = "ENACH" And TransType = "ISIP") Then
                mail.subject = "Authorisation required for Distributor Initiated Reinitiate " + inwordbankname + " SIP Transaction – Ref " + PayRefNo
            Else
                ' For example, the label "Additional Purchase" with PayRefNo 123 gives
                ' "Authorisation required for Distributor Initiated Reinitiate Additional Purchase
                ' Transaction – Ref 123".
                mail.subject = "Authorisation required for Distributor Initiated Reinitiate " + TransType + " Transaction – Ref " + PayRefNo
            End If

            mail.htmlBody = mailbody.ToString()
            ' A blank or whitespace-only path skips the attachment; any other value is handed to
            ' AddAttachment as a file path.
            If (attachment.Trim <> "") Then

                mail.AddAttachment(attachment)
            End If
            mail.Send()
            ' Drops the reference to the COM message once the send call has returned.
            mail = Nothing
        Catch ex As Exception
            ' Any failure, from a missing table row to the send itself, ends up here. The error is
            ' logged under "SendConfMail" with the userid and is not rethrown, so the caller sees
            ' no exception.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "SendConfMail", userid)
        End Try
        Return newBody
    End Function
End Class
