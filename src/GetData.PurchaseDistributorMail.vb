' Builds and sends an HTML email to the distributor or relationship manager who started a mutual
' fund transaction for an investor. PrepareMail_Purchase_SendToDistributor reads investor fields
' from row 0 of table 1 of dsinvdetails and transaction fields from row 0 of table 1 of
' Dstraninfo, and later column checks override earlier ones. It maps the transaction type to a
' display label, then builds a greeting, a details table and a footer whose wording depends on
' Distflag ("G", "M" or anything else). The message is sent through a late-bound CDO.Message with
' SMTP settings from appSettings, and any exception is logged through WriteLog and swallowed.
Imports System.Runtime.Serialization.Json
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Linq

Imports ValneTia.Prisavo.Utilities.Integration
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Data
Imports System.Net.Mail
Imports Microsoft.Reporting.WebForms
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports Encrypt
Imports System.Globalization
Imports GST
Imports MFCentralUCC_REGISTER

Partial Public Class GetData

    ''' <summary>
    ''' Has no Return statement, so callers always get Nothing whether or not the mail was sent. A
    ''' non-empty attachment is treated as a file path for CDO. pangno may be replaced by the panno
    ''' column before the token check at the end. Distflag is compared after ToUpper, so "g" and "G"
    ''' choose the same channel, and the default "" takes the generic branch.
    ''' </summary>
    Public Function PrepareMail_Purchase_SendToDistributor(ByVal Dstraninfo As DataSet, ByVal dsinvdetails As DataSet, ByVal attachment As String, ByVal userid As String, ByVal url As String, Optional ByVal pangno As String = "", Optional ByVal Distflag As String = "") As String
        Dim action As String
        Dim AmcCode As String
        Dim Folio As String
        Dim Amount As String
        Dim mstrMailtemplatecode As String
        Dim ARNCode As String
        Dim EUINCode As String
        Dim Distributor As String
        Dim agentname As String
        Dim agentemail As String
        Dim Bankname As String
        Dim AMOUNT_UNITS As String
        Dim FundCode As String
        Try
            ' Each key is read with ToString(), so a missing key raises NullReferenceException
            ' here. The Catch at the end logs it and no mail is sent.
            Dim fromid As String = ConfigurationManager.AppSettings("frmEmailid").ToString()
            Dim fromidOld As String = "support@registrar.example"
            Dim smtpServer As String = ConfigurationManager.AppSettings("Server").ToString()
            Dim smtpUserName As String = ConfigurationManager.AppSettings("smtpUserName").ToString()
            Dim smtpPassword As String = ConfigurationManager.AppSettings("smtpPassword").ToString()
            Dim smtpPort As String = ConfigurationManager.AppSettings("smtpserverport").ToString()
            Dim sendUsing As String = ConfigurationManager.AppSettings("sendusing").ToString()
            Dim smtpAuthenticate As String = ConfigurationManager.AppSettings("smtpauthenticate").ToString()

            Dim fromidNEW As String
            Dim frmNEWBULKDIST As String
            Dim fromidNEW_DISTRIBUTOR As String
            Dim fromidNEW_DISTRIBUTOR_Taltevia As String
            fromidNEW = ConfigurationManager.AppSettings("frmEmailid_NEW").ToString()
            fromidNEW_DISTRIBUTOR = ConfigurationManager.AppSettings("frmEmailid_NEW_distributor").ToString()
            frmNEWBULKDIST = ConfigurationManager.AppSettings("frmEmailid_NEW_distributorKboltgo").ToString()
            fromidNEW_DISTRIBUTOR_Taltevia = ConfigurationManager.AppSettings("fromEmailid_Miraedistributor").ToString()
            Dim pan As String
            Dim DT As DateTime
            Dim perticular As String

            Dim sb As New StringBuilder
            Dim investorname As String = ""
            Dim arn As String
            Dim DTm As DateTime
            Dim soption As String
            Dim invname As String
            Dim plan As String
            Dim imail As String
            Dim Scheme As String
            Dim dateofpurchase As String
            Dim mobile As String
            Dim appno As String
            Dim appdate As String
            Dim txndate As String
            Dim sipamt As String
            Dim sipcompdate As String
            Dim siccheque As String
            Dim strtdt As String
            Dim enddt As String
            Dim mode As String
            Dim holdings As String
            Dim initdate As String
            Dim dob As String
            Dim validto As String
            Dim refno As String
            Dim rmname As String
            Dim tscheme As String
            Dim tplan As String
            Dim toption As String
            Dim subtrtype As String
            Dim sipsrtdt As String
            Dim sipentdt As String
            Dim units As String
            Dim transaction As String
            Dim URN As String
            ' Needs at least two tables in dsinvdetails and at least one row in table 1. Otherwise
            ' the indexer throws and the whole send ends in the Catch.
            If dsinvdetails.Tables(1).Columns.Contains("cm_name") Then
                invname = dsinvdetails.Tables(1).Rows(0)("cm_name").ToString()
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_email") Then
                imail = dsinvdetails.Tables(1).Rows(0)("cm_email").ToString()
            End If
            If dsinvdetails.Tables(1).Columns.Contains("cm_mobile") Then
                mobile = dsinvdetails.Tables(1).Rows(0)("cm_mobile").ToString()
            End If
            ' Every transaction field comes from row 0 of Dstraninfo table 1. agentname is read
            ' here first, but abm_name at 168 replaces it when that column exists.
            If Dstraninfo.Tables(1).Columns.Contains("agentname") Then agentname = Dstraninfo.Tables(1).Rows(0)("agentname").ToString()
            If Dstraninfo.Tables(1).Columns.Contains("acno") Then
                ' An acno of "0" means no folio exists yet. In that case the "email" column
                ' replaces the investor email read from dsinvdetails. dd_email at 155 still
                ' overrides both.
                If Dstraninfo.Tables(1).Rows(0)("acno").ToString() = "0" Then
                    If Dstraninfo.Tables(1).Columns.Contains("email") Then
                        imail = Dstraninfo.Tables(1).Rows(0)("email").ToString()
                    End If
                End If
            End If

            ' appno has three possible sources, applied in order: refno, then dd_appno, then appno
            ' at 240. The last column present wins.
            If Dstraninfo.Tables(1).Columns.Contains("refno") Then
                appno = Dstraninfo.Tables(1).Rows(0).Item("refno")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("dd_appno") Then
                appno = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_appno"))
            End If

            ' Folio is set from dd_acno here and replaced by acno at 198 when both columns exist.
            If Dstraninfo.Tables(1).Columns.Contains("dd_acno") Then
                Folio = Dstraninfo.Tables(1).Rows(0).Item("dd_acno")
            End If


            If Dstraninfo.Tables(1).Columns.Contains("dd_ihno") Then
                holdings = Dstraninfo.Tables(1).Rows(0).Item("dd_ihno")
            End If


            If Dstraninfo.Tables(1).Columns.Contains("scheme_desc") Then
                Scheme = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("scheme_desc"))
            End If

            If Dstraninfo.Tables(1).Columns.Contains("fm_optiondesc") Then
                soption = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("fm_optiondesc"))
            End If


            If Dstraninfo.Tables(1).Columns.Contains("fm_plandesc") Then
                plan = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("fm_plandesc"))
            End If



            If Dstraninfo.Tables(1).Columns.Contains("dd_mobileno") Then
                mobile = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_mobileno"))
            End If


            If Dstraninfo.Tables(1).Columns.Contains("dd_email") Then
                imail = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_email"))
            End If


            If Dstraninfo.Tables(1).Columns.Contains("agentemail") Then
                agentemail = Dstraninfo.Tables(1).Rows(0)("agentemail").ToString()
            End If

            ' Distributor holds the ARN shown in the mail. It is set in turn from dd_Distributor,
            ' arncode (189) and arncode1 (314), so the last column present wins.
            If Dstraninfo.Tables(1).Columns.Contains("dd_Distributor") Then
                Distributor = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Distributor"))
            End If

            If Dstraninfo.Tables(1).Columns.Contains("abm_name") Then
                agentname = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("abm_name"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("trtype") Then
                action = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("trtype")).ToUpper
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_txndttime") Then
                ' DateTime.Parse uses the server culture. The result is rewritten in a fixed
                ' 12-hour form, so 14:05 becomes "02:05:00 PM".
                DT = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("dd_txndttime").Trim())
                txndate = DT.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            End If
            If Dstraninfo.Tables(1).Columns.Contains("initiatedon") Then
                ' This compares the raw "PAUS" code, since action has not been relabelled yet. For
                ' a pause, initiatedon is shown as stored. Any other type has its value parsed and
                ' reformatted like dd_txndttime, and it overrides that column.
                If action.ToUpper = "PAUS" Then
                    txndate = Dstraninfo.Tables(1).Rows(0)("initiatedon").ToString()
                Else
                    DT = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("initiatedon").Trim())
                    txndate = DT.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
                End If
            End If
            If Dstraninfo.Tables(1).Columns.Contains("trxnvalidtill") Then
                validto = Dstraninfo.Tables(1).Rows(0).Item("trxnvalidtill")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode") Then
                Distributor = Dstraninfo.Tables(1).Rows(0).Item("arncode")
            End If

            If Dstraninfo.Tables(1).Columns.Contains("euincode") Then
                EUINCode = Dstraninfo.Tables(1).Rows(0).Item("euincode")

            End If

            If Dstraninfo.Tables(1).Columns.Contains("acno") Then
                Folio = Dstraninfo.Tables(1).Rows(0).Item("acno")
            End If
            ' "ADD" gets a readable label. Once relabelled, it matches none of the upper-case
            ' checks below, so it falls into the generic Transaction Type, Scheme/Plan/Option and
            ' Amount rows.
            If action.ToUpper() = "ADD" Then
                action = "Additional Purchase"
            End If

            ' Despite their names, AmcCode, Bankname and Amount hold the source scheme, plan and
            ' option text. Only the From Scheme/Plan/Option row at 410 and 414 uses them.
            If Dstraninfo.Tables(1).Columns.Contains("Scheme") Then
                AmcCode = Dstraninfo.Tables(1).Rows(0).Item("Scheme")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Pln") Then
                Bankname = Dstraninfo.Tables(1).Rows(0).Item("Pln")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Opt") Then
                Amount = Dstraninfo.Tables(1).Rows(0).Item("Opt")
            End If
            ' siccheque is the money figure shown as Amount, Lumpsum Amount or ISIP SIP Amount.
            ' Its source is the Amount column, replaced by dd_Amt below when that value is
            ' positive.
            If Dstraninfo.Tables(1).Columns.Contains("Amount") Then
                siccheque = Dstraninfo.Tables(1).Rows(0).Item("Amount")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("AMOUNT_UNITS") Then
                AMOUNT_UNITS = Dstraninfo.Tables(1).Rows(0).Item("AMOUNT_UNITS")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("dd_Amt") Then
                ' The text is compared numerically with 0. A dd_Amt of "5000" replaces siccheque,
                ' while "0" keeps the value from the Amount column.
                If Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_Amt")) > 0 Then
                    siccheque = Dstraninfo.Tables(1).Rows(0).Item("dd_Amt")
                End If

            End If

            If action.ToUpper() = "NEW" Then
                action = "New Purchase"
            End If

            ' Any positive SIP amount relabels the transaction as "New Purchase With SIP",
            ' whatever trtype said. For example, "NEW" with dd_sipamount 1500 becomes that label,
            ' and sipamt is "1500.00" when the column holds a number.
            If Dstraninfo.Tables(1).Columns.Contains("dd_sipamount") Then
                If Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipamount")) > 0 Then
                    sipamt = String.Format("{0:0.00}", Dstraninfo.Tables(1).Rows(0).Item("dd_sipamount"))
                    action = "New Purchase With SIP"
                End If


            End If

            If Dstraninfo.Tables(1).Columns.Contains("appno") Then
                appno = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("appno"))
            End If

            If Dstraninfo.Tables(1).Columns.Contains("dd_sipstartdt") Then
                strtdt = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipstartdt"))
            End If

            If Dstraninfo.Tables(1).Columns.Contains("dd_sipenddt") Then
                enddt = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_sipenddt"))
            End If


            If Dstraninfo.Tables(1).Columns.Contains("dd_fund") Then
                FundCode = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("dd_fund"))
            End If


            ' urnno, when present, overrides URN. The value is shown only for ISIP and SIP
            ' purchases at 441.
            If Dstraninfo.Tables(1).Columns.Contains("URN") Then
                URN = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("URN"))
            End If

            If Dstraninfo.Tables(1).Columns.Contains("urnno") Then
                URN = Convert.ToString(Dstraninfo.Tables(1).Rows(0).Item("urnno"))
            End If

            ' The panno column overrides the pangno argument. That value decides whether
            ' checkinvtoken runs at 479.
            If Dstraninfo.Tables(1).Columns.Contains("panno") Then
                pangno = (Dstraninfo.Tables(1).Rows(0).Item("panno"))
            End If
            If Dstraninfo.Tables(1).Columns.Contains("Units") Then
                units = Dstraninfo.Tables(1).Rows(0).Item("Units")
            End If
            ' Destination scheme, plan and option are read only for the upper-case SWITCH and STP
            ' codes. A SIP relabel at 234 would skip this block.
            If action.ToUpper() = "SWITCH" Or action.ToUpper() = "STP" Then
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


            ' subtrtype is read only for REDEMPTION and SWITCH. It is shown in brackets after the
            ' type at 393, so other types leave it Nothing.
            If action.ToUpper() = "REDEMPTION" Or action.ToUpper() = "SWITCH" Then
                If Dstraninfo.Tables(1).Columns.Contains("subtrtype") Then
                    subtrtype = Dstraninfo.Tables(1).Rows(0).Item("subtrtype")
                End If

            End If
            ' VB treats Nothing as equal to "", so the dd_lname fallback runs when cm_name was
            ' missing or blank. An invname column at 311 overrides both.
            If invname = "" Then
                If Dstraninfo.Tables(1).Columns.Contains("dd_lname") Then
                    invname = Dstraninfo.Tables(1).Rows(0)("dd_lname").ToString()
                End If
            End If
            If action.ToUpper = "PAUS" Then
                action = "SIP Pause"
            End If
            ' The pause start date is shown exactly as stored. The end date is parsed and shown as
            ' dd/MM/yyyy only.
            If Dstraninfo.Tables(1).Columns.Contains("sippausesrtdt") Then
                sipsrtdt = Dstraninfo.Tables(1).Rows(0)("sippausesrtdt")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("sippauseentdt") Then
                DT = DateTime.Parse(Dstraninfo.Tables(1).Rows(0)("sippauseentdt"))
                sipentdt = DT.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            End If

            If Dstraninfo.Tables(1).Columns.Contains("agentmailid") Then
                agentemail = Dstraninfo.Tables(1).Rows(0)("agentmailid")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("invname") Then
                invname = Dstraninfo.Tables(1).Rows(0)("invname")
            End If
            If Dstraninfo.Tables(1).Columns.Contains("arncode1") Then
                Distributor = Dstraninfo.Tables(1).Rows(0)("arncode1")
            End If
            Dim relmngrname As String = ""
            If Dstraninfo.Tables(1).Columns.Contains("rmname") Then
                relmngrname = Dstraninfo.Tables(1).Rows(0)("rmname").ToString
            End If
            ' A "G" message with ARN "000000-0" and agent "DIRECT" goes to the relationship
            ' manager, so rmname is used instead of the distributor name. The same test picks the
            ' RM Name row at 371.
            If Distflag.ToUpper = "G" And Distributor = "000000-0" And agentname = "DIRECT" Then
                sb.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + HttpUtility.HtmlEncode(relmngrname) + " ,</b></td></tr>")
            Else

                sb.Append("<html><body><table width='85%' ><tr><td>Dear <b>" + HttpUtility.HtmlEncode(agentname) + " ,</b></td></tr>")
            End If

            sb.Append("<tr><td>&nbsp;</td></tr>")

            sb.Append("<tr><td><br></td></tr>")

            ' The three intro blocks differ only in greeting and product wording. Each one ends by
            ' opening a td at 341, 352 or 363, and the details table at 368 sits inside it.
            If Distflag.ToUpper = "G" Then
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from NorvaNix KBOLT GO Team! </span> </td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")

                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix's KBOLT GO App to initiate a transaction.</span></td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")
                sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>Please note that the link sent to your investor would be active only for 24 hours, post which you may have to reinitiate the transaction for investor authorisation.</td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the transaction initiated by you:-</span></td></tr>")
                sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>")

            ElseIf Distflag.ToUpper = "M" Then
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from Taltevia Asset Mutual Fund!!</span> </td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")

                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using Taltevia Distributor Services to initiate a transaction.</span></td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")
                sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>Please note that the link sent to your investor would be active only for 24 hours, post which you may have to reinitiate the transaction for investor authorisation.</td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the transaction initiated by you:-</span></td></tr>")
                sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>")

            Else
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Greetings from LanroDexKart team!</span> </td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")

                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Thank you for using NorvaNix’s distributor initiated transaction facility.</span></td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")
                sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'><b>Please note that the DIT link sent to your investor would be active only for 24 hours, post which you may have to reinitiate the transaction for investor authorisation.</td></tr>")
                sb.Append("<tr><td>&nbsp;</td></tr>")
                sb.Append("<tr><td><span style='font-family:trebuchet ms;font-size:13px'>Following are the details of the transaction initiated by you:-</span></td></tr>")
                sb.Append("<tr><td span style='font-family:trebuchet ms;font-size:13px'>")

            End If


            ' Every value taken from the datasets is HTML-encoded before it goes into the body.
            ' The config addresses in the footer are not.
            sb.Append("<table border='1'><tr><td>Transaction Reference Number</td><td>" + HttpUtility.HtmlEncode(appno) + "</td></tr>")

            sb.Append("<tr><td> Transaction Initiated On</td><td>" + HttpUtility.HtmlEncode(txndate) + "</td></tr>")
            If Distflag.ToUpper = "G" And Distributor = "000000-0" And agentname = "DIRECT" Then
                sb.Append("<tr><td>RM Name</td><td>" + HttpUtility.HtmlEncode(relmngrname) + "</td></tr>")
            Else
                sb.Append("<tr><td>Distributor Name</td><td>" + HttpUtility.HtmlEncode(agentname) + "</td></tr>")
            End If

            sb.Append("<tr><td>ARN Code</td><td>" + HttpUtility.HtmlEncode(Distributor) + "</td></tr>")
            ' SWP mails have no EUIN row. An EUIN that is empty or was never set counts as equal
            ' to "", so it shows NOT OPTED.
            If action.ToUpper <> "SWP" Then
                If EUINCode <> "" Then
                    sb.Append("<tr><td>EUIN Code</td><td>" + HttpUtility.HtmlEncode(EUINCode) + "</td></tr>")
                Else
                    sb.Append("<tr><td>EUIN Code</td><td>NOT OPTED</td></tr>")
                End If
            End If
            sb.Append("<tr><td>Investor Name</td><td>" + HttpUtility.HtmlEncode(invname) + "</td></tr>")

            ' A folio of "0" has not yet been allotted. A folio that was never set is not equal to
            ' "0", so its cell is left blank.
            If Not Folio = "0" Then
                sb.Append("<tr><td>Folio Number</td><td>" + HttpUtility.HtmlEncode(Folio) + "</td></tr>")
            Else
                sb.Append("<tr><td>Folio Number</td><td>Yet to be allotted</td></tr>")
            End If
            ' Redemption and switch show the sub-type in brackets, for example "REDEMPTION ( P )"
            ' when subtrtype is "P". A SIP purchase with no lumpsum amount is labelled as a
            ' new-folio SIP registration instead.
            If (action.ToUpper = "REDEMPTION" OrElse action.ToUpper = "SWITCH") Then
                sb.Append("<tr><td>Transaction Type</td><td>" + HttpUtility.HtmlEncode(action) + " ( " + HttpUtility.HtmlEncode(subtrtype) + " ) " + "</td></tr>")
            ElseIf action = "New Purchase With SIP" Then


                If siccheque = Nothing Or siccheque = "" Then
                    sb.Append("<tr><td>Transaction Type</td><td>New folio - Sip Registration</td></tr>")
                Else
                    sb.Append("<tr><td>Transaction Type</td><td>" + HttpUtility.HtmlEncode(action) + "</td></tr>")
                End If


            Else
                sb.Append("<tr><td>Transaction Type</td><td>" + HttpUtility.HtmlEncode(action) + "</td></tr>")
            End If
            ' Only switch and STP get both From and To rows. Redemption and SWP show only the
            ' source. A pause shows the scheme and plan from the scheme_desc and fm_plandesc
            ' columns, and every other type shows scheme_desc alone.
            If (action.ToUpper = "SWITCH" OrElse action.ToUpper = "STP") Then


                sb.Append("<tr><td>From Scheme/Plan/Option</td><td>" + HttpUtility.HtmlEncode(AmcCode) + " / " + HttpUtility.HtmlEncode(Bankname) + " / " + HttpUtility.HtmlEncode(Amount) + "</td></tr>")
                sb.Append("<tr><td>To Scheme/Plan/Option</td><td>" + HttpUtility.HtmlEncode(tscheme) + " / " + HttpUtility.HtmlEncode(tplan) + " / " + HttpUtility.HtmlEncode(toption) + "</td></tr>")
            ElseIf (action.ToUpper = "REDEMPTION" OrElse action.ToUpper = "SWP") Then

                sb.Append("<tr><td>From Scheme/Plan/Option</td><td>" + HttpUtility.HtmlEncode(AmcCode) + " / " + HttpUtility.HtmlEncode(Bankname) + " / " + HttpUtility.HtmlEncode(Amount) + "</td></tr>")
            ElseIf action.ToUpper = "PAUS" Or action.ToUpper = "SIP PAUSE" Then
                sb.Append("<tr><td>Scheme/Plan</td><td>" + HttpUtility.HtmlEncode(Scheme) + " / " + HttpUtility.HtmlEncode(plan) + "</td></tr>")
            Else
                sb.Append("<tr><td>Scheme/Plan/Option</td><td>" + HttpUtility.HtmlEncode(Scheme) + "</td></tr>")
            End If

            ' Switch and redemption take the amount from siccheque, while STP and SWP take it from
            ' AMOUNT_UNITS. Both pair it with Units, for example "Rs.1000 / 25.5 Units".
            If (action.ToUpper = "SWITCH" OrElse action.ToUpper = "REDEMPTION") Then
                sb.Append("<tr><td>Amount/Units</td><td>Rs." + HttpUtility.HtmlEncode(siccheque) + " / " + HttpUtility.HtmlEncode(units) + " Units</td></tr>")
            ElseIf (action.ToUpper = "STP" OrElse action.ToUpper = "SWP") Then
                sb.Append("<tr><td>Amount/Units</td><td>Rs." + HttpUtility.HtmlEncode(AMOUNT_UNITS) + " / " + HttpUtility.HtmlEncode(units) + " Units</td></tr>")
            ElseIf action = "New Purchase With SIP" Then

                ' An empty or unset lumpsum shows NA, which matches the "New folio - Sip
                ' Registration" label chosen at 397.
                If (siccheque = Nothing OrElse siccheque = "") Then
                    sb.Append("<tr><td>Lumpsum Amount</td><td> NA </td></tr>")
                Else
                    sb.Append("<tr><td>Lumpsum Amount</td><td>Rs." + HttpUtility.HtmlEncode(siccheque) + " /- </td></tr>")
                End If
                sb.Append("<tr><td>SIP Amount</td><td>Rs." + HttpUtility.HtmlEncode(sipamt) + " /- </td></tr>")
            ElseIf action.ToUpper = "ISIP" Then
                sb.Append("<tr><td>SIP Amount</td><td>Rs." + HttpUtility.HtmlEncode(siccheque) + " /- </td></tr>")
            Else
                sb.Append("<tr><td>Amount</td><td>Rs." + HttpUtility.HtmlEncode(siccheque) + " /- </td></tr>")
            End If
            ' SIP dates and URN appear for ISIP and for purchases relabelled at 234. sipsrtdt and
            ' sipentdt are used only in the pause rows below.
            If action.ToUpper = "ISIP" Or action = "New Purchase With SIP" Then
                sb.Append("<tr><td>SIP Start Date</td><td>" + HttpUtility.HtmlEncode(strtdt) + "</td></tr>")
                sb.Append("<tr><td>SIP End Date</td><td>" + HttpUtility.HtmlEncode(enddt) + "</td></tr>")
                sb.Append("<tr><td>URN Number</td><td>" + HttpUtility.HtmlEncode(URN) + "</td></tr>")
            End If
            If action.ToUpper = "PAUS" Or action = "SIP Pause" Then
                sb.Append("<tr><td>SIP Pause Start Date</td><td>" + HttpUtility.HtmlEncode(sipsrtdt) + "</td></tr>")
                sb.Append("<tr><td>SIP Pause End Date</td><td>" + HttpUtility.HtmlEncode(sipentdt) + "</td></tr>")

            End If


            ' Only the investor email is shown as contact detail.
            sb.Append("<tr><td>Investor Contact Details</td><td>" + HttpUtility.HtmlEncode(imail) + "</td></tr>")
            ' Each footer first closes the details table, then the outer table. The "G" footer
            ' points to the frmNEWBULKDIST address, "M" uses fixed text, and the default points to
            ' fromid with the fromidNEW_DISTRIBUTOR address in the last line.
            If Distflag.ToUpper = "G" Then
                sb.Append("</table><tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at " + frmNEWBULKDIST + " for further assistance. </span> </td></tr></table>")
                sb.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                sb.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                sb.Append("<tr><td><br><br><br> Regards,</td></tr>")
                sb.Append("<tr><td><br><br> KBOLT GO Team </td></tr>")
                sb.Append("<tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  customercare@fundhouse.example for further assistance.</span> </td></tr>")
            ElseIf Distflag.ToUpper = "M" Then
                sb.Append("</table><tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at customercare@fundhouse.example for further assistance. </span> </td></tr></table>")
                sb.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                sb.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                sb.Append("<tr><td><br><br><br>With Best Regards,</td></tr>")
                sb.Append("<tr><td><br><br>Team-Investor Relations</td></tr>")
                sb.Append("<tr><td><br><br>Taltevia Asset Mutual Fund</td></tr>")
                sb.Append("<tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  customercare@fundhouse.example for further assistance.</span> </td></tr>")

            Else
                sb.Append("</table><tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>You are requested to save this e-mail for future reference. If you have any further queries, please mail us at " + fromid + " for further assistance. </span> </td></tr></table>")
                sb.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                sb.Append("<tr><td><br><br><br> &nbsp;</td></tr>")
                sb.Append("<tr><td><br><br><br> Regards,</td></tr>")
                sb.Append("<tr><td><br><br> LanroDexKart team </td></tr>")
                sb.Append("<tr><td><br><br><br> <span style='font-family:trebuchet ms;font-size: 10px'>Please write to us at  " + fromidNEW_DISTRIBUTOR + " for further assistance.</span> </td></tr>")
            End If


            ' The final close comes after the footer rows, so the markup ends with this closing
            ' table tag.
            sb.Append("</table></body></html>")
            Dim spno As String
            ' Nothing compares equal to "", so checkinvtoken runs only for a non-empty PAN.
            ' Otherwise spno is set to "".
            If pangno <> "" Or pangno <> Nothing Then
                spno = checkinvtoken(pangno)
            Else
                spno = ""
            End If


            Dim fromid1 As String
            Dim strstartdt As String
            ' String.Format with no placeholders returns today's "dd-MM-yyyy" unchanged, whatever
            ' the server's culture. "05-03-yyyy" becomes "03-05-yyyy".
            strstartdt = String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(1) + "-" + String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(0) + "-" + String.Format(Now.ToString("dd-MM-yyyy"), "MM/dd/yyyy").Split("-")(2)

            ' This turns the dd/MM date part of txndate into MM-dd. "05/03/yyyy 10:15:30 AM"
            ' becomes "03-05-yyyy 10:15:30 AM". A txndate without exactly two slashes, such as a
            ' raw pause initiatedon value, leaves appdatetime as "".
            Dim appdatetime As String
            appdatetime = ""
            If Not txndate = "" Then

                Dim nsplit = txndate.Split("/")
                If nsplit.Length = 3 Then
                    appdatetime = txndate.Split("/")(1) + "-" + txndate.Split("/")(0) + "-" + txndate.Split("/")(2)
                End If
            End If

            ' CDO.Message is created late-bound, so its members are resolved at run time. The
            ' configuration fields must be set and committed with Update before Send, or the
            ' values below are not applied.
            Dim objmsg As Object = CreateObject("CDO.Message")
            With objmsg.Configuration.Fields
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = smtpServer
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = smtpPort
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = sendUsing
                .Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = smtpAuthenticate
                .Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = smtpUserName
                .Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = smtpPassword
                .Update()
            End With
            ' The custom header joins a channel prefix, FundCode, Folio and appno with
            ' underscores. FundCode "F1", Folio "123" and appno "R9" give "<prefix>_F1_123_R9".
            With objmsg.Fields
                If Distflag.ToUpper = "G" Then
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "KboltGo_PrepareMailPurchaseDistributor_" + FundCode + "_" + Folio + "_" + appno
                ElseIf Distflag.ToUpper = "M" Then
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "Taltevia_PrepareMailPurchaseDistributor_" + FundCode + "_" + Folio + "_" + appno
                Else
                    .Item("urn:schemas:mailheader:X-APIHEADER") = "KFinkart_PrepareMailPurchaseDistributor_" + FundCode + "_" + Folio + "_" + appno
                End If
                .Update()
            End With

            If Distflag.ToUpper = "G" Then
                objmsg.From = frmNEWBULKDIST
            ElseIf Distflag.ToUpper = "M" Then
                objmsg.From = fromidNEW_DISTRIBUTOR_Taltevia
            Else
                objmsg.From = fromidNEW
            End If
            Dim Bcmailid As String = ""
            ' The mail goes only to agentemail. That value comes from the agentemail column, with
            ' agentmailid at 308 overriding it. The investor's own address appears only in the
            ' body.
            objmsg.To = agentemail

            If Distflag.ToUpper = "M" Then
                ' A missing TalteviaBccMailids key gives Nothing here without throwing. The other
                ' channels use a fixed list.
                objmsg.bcc = ConfigurationManager.AppSettings("TalteviaBccMailids")
            Else
                objmsg.bcc = "alerts.one@mailhost.example,alerts.two@mailhost.example,alerts.three@registrar.example"
            End If
            ' Example subject for the default channel: action "New Purchase" with appno "R9" gives
            ' "Distributor Initiated New Purchase Transaction – Ref : R9".
            If Distflag.ToUpper = "G" Then
                objmsg.Subject = "RM Initiated  " + action + " Transaction- Ref :  " + appno
            Else
                objmsg.Subject = "Distributor Initiated " + action + " Transaction – Ref : " + appno
            End If

            objmsg.htmlBody = sb.ToString
            ' A blank or whitespace-only attachment string sends the mail without a file. Any
            ' other value goes to CDO's AddAttachment.
            If Not attachment.Trim() = "" Then
                objmsg.AddAttachment(attachment)
            End If
            ' Send runs synchronously through the configured SMTP server. Any failure is raised
            ' here and handled by the Catch below.
            objmsg.Send()

            objmsg = Nothing
        Catch ex As Exception
            ' Every failure ends here: a missing column value, a parse error, a missing config key
            ' or an SMTP error. It is logged under "SendConfMail" with the caller's userid and not
            ' rethrown.
            WriteLog(ex.Message, ex.Source, System.DateTime.Now.ToString, "SendConfMail", userid)
        End Try
    End Function

End Class
