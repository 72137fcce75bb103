' Builds and sends the notice that tells a distributor a transaction they started for an investor
' is waiting for the investor's confirmation. PrepareMail_TalteviaDIT_Dist reads only the first
' row of table 1 in each of two DataSets, where later columns override earlier ones for the same
' value. It then builds a fixed HTML body in which the investor name is the only transaction
' value. It reads SMTP settings and sender addresses from application settings, configures a
' late-bound CDO.Message with them, adds a custom header and sends the mail to the agent e-mail
' with a configured BCC. Every failure, from a missing table or setting to the send itself, ends
' in one catch that writes a log entry.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.ServiceModel
Imports System.Text
Imports System.Web.HttpContext
Imports System.Security.Cryptography
Imports System.IO
Imports System.Math
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Globalization
Imports System.Configuration
Partial Public Class GetData

#Region "Prepare_TalteviaDIT_Dist"
    ''' <summary>
    ''' Neither path executes a Return, so callers receive Nothing whether the mail was sent or the
    ''' catch logged a failure; the outcome is visible only in the log. Dstraninfo and dsinvdetails
    ''' must each hold a table at index 1 with at least one row, because only Rows(0) is read and a
    ''' missing table or row throws into the catch. The pangno argument is replaced when the table
    ''' has a panno column.
    ''' </summary>
    Public Function PrepareMail_TalteviaDIT_Dist(ByVal Dstraninfo As DataSet, ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, Optional ByVal pangno As String = "", Optional ByVal Distflag As String = "") As String
        Try
            Dim mailid, agmempno, agmail, inv_passport, inv_Pan, inv_Nationality, mfcode, folioNo As String
            Dim tpin, uccno, tacno, email_address, arncode, euincode, acno, scanrefno, schemename, Msg As String
            Dim optname, plnname, invname, MobileNo, Emailid, agentname, agentcolor, agentemail, arno, lmsid, txnstartdt As String
            Dim abmname, checktime, sipflag, Outputoption, fname As String
            Dim txnvalidtill, sipstart, sipenddate, dharflag As String
            Dim btnlink, aofund, appno, facname, amt, sipamt, branch, path, tscheme, topt, tpln, trtype, towardsdig, sippausesrtdt, sippausedate, invCAMSTrack, sipflagfc, invtokenno As String
            Dim DistMailId, Mbrtype, strarncode, freshletter, DistName, strcitylist, strarnno, strlmsid, monthlysipamt, regularaddamount, txndate, sipfrquency, sipfromdt, siptodt, appnodate, investertype As String
            Dim EUIN_FlAG, headerimagepath, Divclpath, Rnaclpath, AgentCodeFlag, subtrtype, trtopbsd, trefno, facdd, sipaccno, sipibank, rmname, panverify, emailflag As String
            Dim stampdutypath, cdslMfname, sbcdcependdt, sbcdcstrtdt, topbdstaten, sipcitylist, payableamout, tpayableamount, PayoutOption, chequefcode, ddchqIhno, rtgsifsccode, strfromDt As String
            Dim sourcfundid, sourcbankname, sourcbankcode, txndttimecdsl, CDSLBookDescr, tSchemeDesc, fundname, agCodeFlag, sipfirstinsttxndt, sbcdcstartdt, appliedaddmonth As String
            Dim clascustLstGrpID, clascustLstGrpNm, ncrTranStatus, ncrTranStsCD, ddcelendt, CDSLschemename, multicashbonuslbl, multicashbonusamount, multicashbonusunits, payableamount As String
            Dim TransCDSLBookDescr, sipditppcode, sipbsedate, frombsedate, tobsedate, jointcustapplicable, jointHld1, jointHld1PanNum, jointHld2, jointHld2PanNum As String
            Dim jointHld1Nationality, jointHld2Nationality, deviceIdentificationNumber, zipCode, trnoflg, trref_no, clientloc As String
            Dim AllSchemeNames, SipFlagNew, AllPlanNames, AllOptionNames, AllSipFlags, purchasemode, trDate, deviceId, credittodlftg, dd_lives, dd_leadno, dd_acno, dd_bankname, dd_Branch, dd_accno, dd_Net_Amt, Timeslot, tSelectionnew As String
            Dim dd_mobileno, dd_pan1, dd_ihno, dd_email, rmid, branchname, dd_employeid, dd_Distributor, arncode1, dd_acno1, dd_apptno, dd_IC, refno, dd_amount, dd_fund, dd_invname, seqno, txnno, OrderNo, trtxnNo, appnNo, invDOB, investertype1, PinCode, jointholderdetails, purchasemode1, httptsttype, smsnedit, smsntype, Transmodes, trtypenames, AMC_Code, RTA_Code, Authorization_PD As String
            Dim cdslbkDate, transCategoryFlg, paymodeFlg, schemetype, Fund_flag, MobileNumber, Source, distributorcode, Investor_Name, Investor_Mobile, Bank_Code, Bank_Name, Registration_Status, CDSL_Bank_Account_Number, Instrution_No, Payment_StartRange, Payment_EndRange, Mandate_Start_Date, Mandate_End_Date, Reference_No, Txn_Attempts, Unique_Id, appnoindex, Mdate As String
            Dim sbcdcTxnType, data_for_hyoerlink, Response, Http_Response, strURL, InvStatus, Invtrans_Link, mflglmail As String
            Dim amountPalceHolder, sipAmtPalceHolder, cdslpanno, cdslTrackId, SBCDCTrackId, sbtoken, cdsltoken, dtfreq, agentnameFC, clientloc1, sipstartdtFC1, sipstdate, siteddate As String
            Dim sipstartdtFC, sipenddtFC, branchFC, sipamountFC, payableamountFC, depositorypayoutFC As String
            Dim dt_acc_chk_ajax_req As String
            Dim txndttime_cdsl, txndttimenew, dd_days, tenure As String
            Dim dd_amount1, dd_period, dd_tpin, smtpservername, smtpport, smtppwd, smtpuser, frommailid_new As String
            Dim frmEmailid_NEW, frmEmailid_NEW_distributor, frmEmailid_NEW_distributorKboltgo, fromEmailid_Miraedistributor, preparedmsg As String
            Dim flxperiodFC, flxcadenceFC, flxamountFC As String
            Dim lumpsumFC, lumpsumFCnew, lumpsumAmountFC, lumpsumdateFC As String
            Dim StepupcadenceFC, StepupamountFC As String
            Dim mode, modenew, schemecode As String
            Dim smtpserver, pwd, userName, sport, usingauth As String
            Dim multicashflag, bsestatus, ModeofPayment As String
            Dim txndttimecams, DistributorArnno As String
            Dim LswitchFlag, relationshipmanager, rmcontactnumber, rmemail, prevremutiQuoteno, AMC_FLAG, CusCareEmailId, RMQuote_Flag, RMQuote_Subject, RMQuote_Body, Branch_LocationName, clientregloc, clientregemail As String

            smtpport = System.Configuration.ConfigurationManager.AppSettings("frmEmailid").ToString()

            frmEmailid_NEW_distributorKboltgo = "mfspins@registrar.example"

            ' Each of these settings is required: AppSettings returns Nothing for an absent key
            ' and the ToString call then throws, which reaches the catch before any mail is built.
            smtpserver = System.Configuration.ConfigurationManager.AppSettings("Server").ToString()
            userName = System.Configuration.ConfigurationManager.AppSettings("smtpUserName").ToString()
            pwd = System.Configuration.ConfigurationManager.AppSettings("smtpPassword").ToString()
            sport = System.Configuration.ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim smtpServerusing As String = System.Configuration.ConfigurationManager.AppSettings("sendusing").ToString()
            usingauth = System.Configuration.ConfigurationManager.AppSettings("smtpauthenticate").ToString()
            frmEmailid_NEW = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            frmEmailid_NEW_distributor = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributor").ToString()
            ' This configured value replaces the address assigned a few lines above, so the
            ' setting is the one in effect.
            frmEmailid_NEW_distributorKboltgo = System.Configuration.ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            fromEmailid_Miraedistributor = System.Configuration.ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            Dim objEmail As System.Text.StringBuilder = New System.Text.StringBuilder
            Msg = ""

            ' Each column read below is guarded by Columns.Contains, so an absent column leaves
            ' its variable Nothing. When several columns feed one variable, the last one present
            ' wins; for example, scanrefno takes refno, then dd_appno, then appno.
            If Dstraninfo.Tables(1).Columns.Contains("ModeofPayment") = True Then
                ModeofPayment = Dstraninfo.Tables(1).Rows(0)("ModeofPayment").ToString()
            End If
            ' Investor name, e-mail and mobile come first from the investor DataSet; transaction
            ' columns further down may overwrite each of them.
            If dsinvdetails.Tables(1).Columns.Contains("cm_name") Then
                invname = dsinvdetails.Tables(1).Rows(0)("cm_name").ToString()

            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_email") Then
                Emailid = dsinvdetails.Tables(1).Rows(0)("cm_email").ToString()
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_mobile") Then
                MobileNo = dsinvdetails.Tables(1).Rows(0)("cm_mobile").ToString()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("agentname") = True Then
                agentname = Dstraninfo.Tables(1).Rows(0)("agentname").ToString()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("acno") = True Then
                ' The email column replaces the investor's e-mail only when the account number is
                ' exactly "0"; dd_email below still overrides both.
                If Dstraninfo.Tables(1).Rows(0)("acno").ToString() = "0" Then
                    If Dstraninfo.Tables(1).Columns.Contains("email") = True Then
                        Emailid = Dstraninfo.Tables(1).Rows(0)("email").ToString()
                    End If
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("refno") = True Then
                scanrefno = Dstraninfo.Tables(1).Rows(0)("refno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_appno") = True Then
                scanrefno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_acno") = True Then
                tacno = Dstraninfo.Tables(1).Rows(0)("dd_acno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_ihno") = True Then
                inv_Pan = Dstraninfo.Tables(1).Rows(0)("dd_ihno")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("scheme_desc") = True Then
                schemename = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("scheme_desc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_optiondesc") = True Then
                optname = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_optiondesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("fm_plandesc") = True Then
                plnname = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("fm_plandesc"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_mobileno") = True Then
                MobileNo = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_mobileno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_email") = True Then
                Emailid = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_email"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("agentemail") = True Then
                agentemail = Dstraninfo.Tables(1).Rows(0)("agentemail").ToString()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") = True Then
                arncode = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Distributor"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("abm_name") = True Then
                agentname = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("abm_name"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("trtype") = True Then
                ' Upper-casing here makes the later code tests case-insensitive, so "isip" or
                ' "Add" match "ISIP" and "ADD". Without a trtype column the variable stays
                ' Nothing, and the next trtype.ToUpper call throws into the catch, so no mail is
                ' sent.
                trtype = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("trtype")).ToUpper()
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_txndttime") = True Then
                ' DateTime.Parse uses the server's current culture, and a blank or unparseable
                ' value throws into the catch. The value is then rewritten as day/month/year with
                ' a 12-hour clock, so a time of 14:05:09 appears as 02:05:09 PM.
                Dim dateTime_new As DateTime = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("dd_txndttime").Trim())
                txnstartdt = dateTime_new.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
            End If

            ' When present, initiatedon replaces the time taken from dd_txndttime. The PAUS test
            ' runs before trtype is renamed to SIP Pause below, so pause transactions keep the
            ' column text unparsed.
            If Dstraninfo.Tables(1).Columns.Contains("initiatedon") = True Then
                If trtype.ToUpper = "PAUS" Then
                    txnstartdt = Dstraninfo.Tables(1).Rows(0)("initiatedon").ToString()
                Else
                    Dim dateTime_new As DateTime = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("initiatedon").Trim())
                    txnstartdt = dateTime_new.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                End If

            End If
            If Dstraninfo.Tables(1).Columns.Contains("trxnvalidtill") = True Then
                txnvalidtill = Dstraninfo.Tables(1).Rows(0)("trxnvalidtill")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode") = True Then
                arncode = Dstraninfo.Tables(1).Rows(0)("arncode")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("euincode") = True Then
                euincode = Dstraninfo.Tables(1).Rows(0)("euincode")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("acno") = True Then
                tacno = Dstraninfo.Tables(1).Rows(0)("acno")
            End If
            ' Renaming happens in place, so each later test sees the display text. After ADD
            ' becomes Additional Purchase, it matches none of the other codes tested below.
            If trtype.ToUpper = "ADD" Then
                trtype = "Additional Purchase"
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Scheme") = True Then
                schemename = Dstraninfo.Tables(1).Rows(0)("Scheme")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Pln") = True Then
                plnname = Dstraninfo.Tables(1).Rows(0)("Pln")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Opt") = True Then
                optname = Dstraninfo.Tables(1).Rows(0)("Opt")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Amount") = True Then
                amt = Dstraninfo.Tables(1).Rows(0)("Amount")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("AMOUNT_UNITS") = True Then
                AMC_FLAG = Dstraninfo.Tables(1).Rows(0)("AMOUNT_UNITS")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Amt") = True Then
                ' The string is read as a number for the comparison. An empty (null) or non-numeric
                ' dd_Amt counts as zero: it, like a negative value, keeps the earlier Amount.
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_Amt"))) > 0 Then
                    amt = Dstraninfo.Tables(1).Rows(0)("dd_Amt")
                End If
            End If
            If trtype.ToUpper = "NEW" Then
                trtype = "New Purchase"

            End If
            ' A positive SIP amount overrides whatever trtype holds by now, including Additional
            ' Purchase or a SWITCH code, so the switch and redemption fields below are then
            ' skipped. String.Format applies two decimals only when the column holds a number, so
            ' 1500 becomes 1500.00; a text value passes through unchanged.
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") = True Then
                If Val(Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))) > 0 Then
                    sipamt = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0)("dd_sipamount"))
                    trtype = "New Purchase With SIP"
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("appno") = True Then
                scanrefno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("appno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipstartdt") = True Then
                sipstart = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipstartdt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipenddt") = True Then
                sipenddate = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_sipenddt"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_fund") = True Then
                aofund = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("dd_fund"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("URN") = True Then
                refno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("URN"))
            End If
            ' urnno is read second, so it wins over URN when both columns exist.
            If Dstraninfo.Tables(1).Columns.Contains("urnno") = True Then
                refno = Convert.ToString(Dstraninfo.Tables(1).Rows(0)("urnno"))
            End If

            ' This overwrites the pangno argument, so a value passed by the caller survives only
            ' when the table has no panno column.
            If Dstraninfo.Tables(1).Columns.Contains("panno") = True Then
                pangno = Dstraninfo.Tables(1).Rows(0)("panno")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("Units") = True Then
                facdd = Dstraninfo.Tables(1).Rows(0)("Units")
            End If
            ' Target scheme, plan and option are read only for SWITCH and STP, and the sub-type
            ' only for REDEMPTION and SWITCH, always tested against the upper-cased code.
            If trtype.ToUpper = "SWITCH" Or trtype.ToUpper = "STP" Then

                If Dstraninfo.Tables(1).Columns.Contains("tscheme") = True Then
                    tSchemeDesc = Dstraninfo.Tables(1).Rows(0)("tscheme")
                End If
                If Dstraninfo.Tables(1).Columns.Contains("tpln") = True Then
                    tpln = Dstraninfo.Tables(1).Rows(0)("tpln")
                End If
                If Dstraninfo.Tables(1).Columns.Contains("topt") = True Then
                    topt = Dstraninfo.Tables(1).Rows(0)("topt")
                End If
            End If
            If trtype.ToUpper = "REDEMPTION" Or trtype.ToUpper = "SWITCH" Then
                If Dstraninfo.Tables(1).Columns.Contains("subtrtype") = True Then
                    subtrtype = Dstraninfo.Tables(1).Rows(0)("subtrtype")
                End If
            End If
            ' In VB a Nothing string equals "", so dd_lname is also used when the investor DataSet
            ' had no cm_name column. An invname column further down replaces either value.
            If invname = "" Then
                If Dstraninfo.Tables(1).Columns.Contains("dd_lname") = True Then
                    invname = Dstraninfo.Tables(1).Rows(0)("dd_lname").ToString()
                End If
            End If
            If trtype.ToUpper = "PAUS" Then
                trtype = "SIP Pause"

            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippausesrtdt") = True Then
                sippausesrtdt = Dstraninfo.Tables(1).Rows(0)("sippausesrtdt")

            End If

            If Dstraninfo.Tables(1).Columns.Contains("sippauseentdt") = True Then
                ' This is parsed with the current culture and kept as a date only; an unparseable
                ' value throws into the catch.
                Dim dateTime_new2 As DateTime = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("sippauseentdt"))
                sippausedate = dateTime_new2.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

            End If
            If Dstraninfo.Tables(1).Columns.Contains("agentmailid") = True Then
                ' agentmailid overrides agentemail, and the result becomes the only To recipient
                ' of the mail.
                agentemail = Dstraninfo.Tables(1).Rows(0)("agentmailid")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("invname") = True Then
                invname = Dstraninfo.Tables(1).Rows(0)("invname")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode1") = True Then
                ' arncode takes dd_Distributor, then arncode, then arncode1, with the last present
                ' column winning.
                arncode = Dstraninfo.Tables(1).Rows(0)("arncode1")
            End If
            rmname = ""
            If Dstraninfo.Tables(1).Columns.Contains("rmname") = True Then
                rmname = Dstraninfo.Tables(1).Rows(0)("rmname").ToString()
            End If
            ' There is no ToString call here, so an absent Miraelogo key yields an empty image
            ' source instead of an exception.
            headerimagepath = System.Configuration.ConfigurationManager.AppSettings("Miraelogo")
            objEmail.Append("<html><body><table width='85%'><tr><td><img src='" & headerimagepath & "' /></td></tr>")
            objEmail.Append("<tr><td>&nbsp;</td></tr>")
            objEmail.Append("<tr><td>Dear Partner,</b></td></tr>")
            objEmail.Append("<tr><td><br></td></tr>")
            objEmail.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia Asset Mutual Fund!!</span></td></tr>")
            objEmail.Append("<tr><td>&nbsp;</td></tr>")
            ' The investor name is HTML-encoded, so characters such as < or & display as text
            ' rather than being read as markup.
            objEmail.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We Thank you for recommending our funds to your esteemed investor " & HttpUtility.HtmlEncode(invname) & ".</span></td></tr>")
            objEmail.Append("<tr><td>&nbsp;</td></tr>")
            objEmail.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>We have sent an email requesting the Investor to confirm the transaction. As such, we also request you to kindly check with the Investor on the receipt of the transaction link.</td></tr>")
            objEmail.Append("<tr><td>&nbsp;</td></tr>")
            objEmail.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>This is an auto generated email, please do not reply. For any further assistance, call us: Toll-free:1800-000-000 or email to: customercare@fundhouse.example </td></tr>")
            objEmail.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>We assure you of our best services at all times.</span></td></tr>")
            objEmail.Append("<tr><td>&nbsp;</td></tr>")
            objEmail.Append("<tr><td>Warm Regards,</td></tr>")
            objEmail.Append("<tr><td>Team-Investor Relations</td></tr>")
            objEmail.Append("<tr><td>Taltevia Asset Mutual Fund</td></tr>")
            objEmail.Append("<tr><td><br><br><br><span style='font-family:trebuchet ms;font-size:13px'>Mutual Fund investments are subject to market risks, read all scheme related documents carefully.</span></td></tr>")
            objEmail.Append("</table></body></html>")


            ' A nonblank PAN is passed to checkinvtoken. A Nothing or empty value compares equal
            ' to "" in VB and leaves the token empty.
            If pangno <> "" Or pangno <> Nothing Then
                invtokenno = checkinvtoken(pangno)
            Else
                invtokenno = ""
            End If
            Dim dateSplitArray(4) As String
            ' String.Format is given no placeholders, so it returns today's date as dd-MM-yyyy
            ' text. The split parts are then reassembled month first, so day D, month M and year Y
            ' give M-D-Y.
            dateSplitArray(0) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1)
            dateSplitArray(1) = "-"
            dateSplitArray(2) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0)
            dateSplitArray(3) = "-"
            dateSplitArray(4) = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)
            appnoindex = String.Concat(dateSplitArray)
            Mdate = ""
            ' A txnstartdt in the dd/MM/yyyy hh:mm:ss tt form splits on "/" into exactly three
            ' parts, with the last part carrying the year and time. Mdate therefore becomes
            ' month-day-year followed by the time. A raw PAUS value without two slashes leaves
            ' Mdate empty.
            If txnstartdt <> "" Then
                Dim dateSplitArray_t() As String = txnstartdt.Split("/")
                If dateSplitArray_t.Length = 3 Then
                    Dim dateSplitArray_new(4) As String
                    dateSplitArray_new(0) = txnstartdt.Split("/")(1)
                    dateSplitArray_new(1) = "-"
                    dateSplitArray_new(2) = txnstartdt.Split("/")(0)
                    dateSplitArray_new(3) = "-"
                    dateSplitArray_new(4) = txnstartdt.Split("/")(2)
                    Mdate = String.Concat(dateSplitArray_new)
                End If
            End If

            Dim urlobj As Object
            ' CDO.Message is a late-bound COM object, so the member names below are resolved only
            ' at run time, and a wrong name surfaces as an exception in the catch.
            urlobj = CreateObject("CDO.Message")


            ' The configuration fields take effect only after Update, which must run before Send.
            With urlobj.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpserver
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = sport
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = smtpServerusing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = usingauth
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = userName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = pwd
                .Update()
            End With


            ' Custom headers go through the message's own Fields collection and, like the
            ' configuration, need Update to be committed.
            Dim flds As Object
            flds = urlobj.Fields
            ' This custom header identifies the mail by fund, account and reference. Fund "AB",
            ' account "123" and ref "9" give "Taltevia_PrepareMailPurchaseDistributor_AB_123_9". A
            ' missing part leaves adjacent underscores.
            flds.Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" & aofund & "_" & tacno & "_" & scanrefno
            flds.Update()
            flds = Nothing

            urlobj.From = fromEmailid_Miraedistributor
            Msg = ""

            urlobj.To = agentemail

            ' Every mail also goes to the BCC list taken from the TalteviaBccMailids setting.
            urlobj.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")
            ' With ENACH payment the subject names the payment mode only when trtype is exactly
            ' "ISIP". Any other ENACH type gets the subject of the other payment modes.
            If ModeofPayment = "ENACH" And trtype = "ISIP" Then
                ' For example, payment mode ENACH, type ISIP and ref 77 give a subject ending
                ' "Distributor Initiated ENACH SIP Transaction – Ref 77".
                urlobj.subject = "Authorisation required for Distributor Initiated " & ModeofPayment & " SIP Transaction – Ref " & scanrefno

            Else
                ' Other cases use the renamed type text. For example, a NEW row with a positive
                ' SIP amount reads "Distributor Initiated New Purchase With SIP Transaction".
                urlobj.subject = "Authorisation required for Distributor Initiated " & trtype & " Transaction – Ref " & scanrefno

            End If
            urlobj.htmlBody = objEmail.ToString()
            ' attachment must not be Nothing, because Trim would throw. Empty or whitespace-only
            ' text sends the mail without an attachment.
            If attachment.Trim() <> "" Then
                urlobj.AddAttachment(attachment)
            End If

            ' A send failure raises an exception that the catch logs; the send is not retried.
            urlobj.Send()
            urlobj = Nothing


        Catch ex As Exception
            ' The entry carries the method name and userid so it can be traced to the caller, and
            ' the exception is not rethrown.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString(), "PrepareMail_TalteviaDIT_Dist", userid)
        End Try
    End Function
#End Region

End Class
