' Records a mutual-fund purchase and continues it to a confirmation step; the other transaction
' types go to a separate redemption call. btnConfirmpayfn reads the purchase row from the caller's
' DataSet and passes it to savePurchaseData, which runs a stored procedure. If that call reports
' error code "0", it reloads the pending record with fun_GetPurPending using the reference the
' save returned. For four distributor flags it then builds a proceed URL and hands it on. Every
' database helper names its result tables "Dtinformation" and "DtData", and the callers index them
' by position.
Imports DotNetIntegrationKit
Imports System
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Configuration
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports System.Web.Script.Serialization

Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI

Imports System.Web.UI.Page
Partial Public Class GetData

    ''' <summary>
    ''' One encoder object is held by the class and reused for every query-string value in the
    ''' proceed URLs.
    ''' </summary>
    Dim obj1 As New EncodingDecoding
    Dim dsSub As DataSet
    Dim params As ArrayList
    Dim CurDate As Date
    ''' <summary>
    ''' Overwritten with the trtype argument on every call to btnConfirmpayfn, so it only holds the
    ''' most recent transaction type.
    ''' </summary>
    Dim hdnTrtype As String
    ''' <summary>
    ''' Passed as the transaction id to ConfirmRedemption on the non-purchase path, so it must hold
    ''' that id before btnConfirmpayfn is called.
    ''' </summary>
    Dim hdnId As String

    ''' <summary>
    ''' Handles a purchase when trtype is exactly "P" (case-sensitive here). It returns the
    ''' pending-purchase DataSet on success, or the raw save result when the save reports an error.
    ''' It returns Nothing when the save yields no tables and on every non-"P" path, so callers must
    ''' check for Nothing. Only the purchase path reads ds; it expects Tables(1).Rows(0) to carry
    ''' every column read below.
    ''' </summary>
    Protected Function btnConfirmpayfn(ByVal fund As String, ByVal trtype As String, ByVal refno As String, ByVal ds As DataSet, Optional ByVal Os As String = "", Optional ByVal customfund As String = "", Optional ByVal RTGS_NEFT_UTR_No As String = "", Optional ByVal RTGS_NEFT_Amount As String = "", Optional ByVal RTGS_NEFT_Date As String = "", Optional ByVal RTGS_NEFT_Bank_name_scheme As String = "", Optional ByVal RTGS_NEFT_Investor_account_no As String = "", Optional ByVal RTGS_NEFT_Investor_bank_IFSC As String = "", Optional ByVal RTGS_NEFT_Bank_Name As String = "") As DataSet
        Dim dspurmast, dspur, dsresponsemain As DataSet
        dspurmast = ds
        hdnTrtype = trtype
        If hdnTrtype = "P" Then
            CurDate = Now
            Dim FundCode, SchemeCode, PlanCode, OptionCode, folio, Amount, AgentCode, SubBroker, ChequeNo, ChequeDate,
            PaymentType, BankId, BankAcno, UserId, BranchName, PanNo, Mstatus As String
            Dim Fname, Mname, Lname, MailId, MapinId, EntBy, TrDate, EntDate, RTGSAcctype, EuinNo, EuinFlag, EuinOpt, EuinSubArnCode As String
            Dim DpId, ClientId, AllotmentMode, ProxyBranch, ErrNo, ErrMsg, Imeino As String
            Dim nom1, nom2, nom3, nomper1, nomper2, nomper3 As String
            Dim SipFreq, SipStrtDate, SipEndDate, SipAmt As String
            Dim DistFlag As String
            Mstatus = ""
            Fname = ""
            Mname = ""
            Lname = ""
            MailId = ""
            MapinId = ""
            EntBy = ""
            TrDate = ""
            EntDate = ""
            EuinNo = ""
            EuinFlag = ""
            EuinOpt = ""
            EuinSubArnCode = ""
            DpId = ""
            ClientId = ""
            AllotmentMode = ""
            ProxyBranch = ""
            ErrNo = ""
            Imeino = ""
            nom1 = ""
            nom2 = ""
            nom3 = ""
            nomper1 = ""
            nomper2 = ""
            SipFreq = ""
            SipStrtDate = ""
            SipEndDate = ""
            DistFlag = ""

            ' The distributor flag is read first because it is passed to the stored procedure and
            ' later decides whether a proceed URL is built.
            DistFlag = dspurmast.Tables(1).Rows(0)("i_InvDistFlag").ToString

            FundCode = dspurmast.Tables(1).Rows(0)("i_Fund").ToString
            SchemeCode = dspurmast.Tables(1).Rows(0)("i_Scheme").ToString
            PlanCode = dspurmast.Tables(1).Rows(0)("i_Plan").ToString
            OptionCode = dspurmast.Tables(1).Rows(0)("i_Option").ToString
            folio = dspurmast.Tables(1).Rows(0)("i_Acno").ToString
            Amount = dspurmast.Tables(1).Rows(0)("i_UntAmtValue").ToString
            AgentCode = dspurmast.Tables(1).Rows(0)("ARNCode").ToString
            SubBroker = dspurmast.Tables(1).Rows(0)("Subbroker").ToString
            Imeino = dspurmast.Tables(1).Rows(0)("dd_macid").ToString
            ChequeNo = "222222"
            ChequeDate = "01/01/1900"
            UserId = dspurmast.Tables(1).Rows(0)("USERID").ToString
            BranchName = dspurmast.Tables(1).Rows(0)("ID").ToString
            PanNo = dspurmast.Tables(1).Rows(0)("PanNo").ToString
            Fname = dspurmast.Tables(1).Rows(0)("i_Fname").ToString
            EuinNo = dspurmast.Tables(1).Rows(0)("EuinCode").ToString
            EuinFlag = dspurmast.Tables(1).Rows(0)("EuinValid").ToString
            EuinOpt = dspurmast.Tables(1).Rows(0)("euindeclaration").ToString
            EuinSubArnCode = dspurmast.Tables(1).Rows(0)("SubbrokerArn").ToString
            DpId = ""
            ClientId = ""
            AllotmentMode = ""
            ProxyBranch = ""
            BankAcno = ""
            EntDate = dspurmast.Tables(1).Rows(0)("EntDt").ToString
            TrDate = dspurmast.Tables(1).Rows(0)("EntDt").ToString
            ErrNo = ""
            ErrMsg = ""
            ' These reassignments are the values that reach savePurchaseData, so the cheque number
            ' sent is empty and the cheque date is the fixed 01/01/1900.
            ChequeNo = ""
            ChequeDate = "01/01/1900"
            ' Split("~")(0) keeps only the text before the first tilde, and a value with no tilde
            ' passes through whole. For example, "NEFT~abc" becomes "NEFT" and "NEFT" stays
            ' "NEFT". A DBNull column becomes "" through ToString.
            PaymentType = dspurmast.Tables(1).Rows(0)("Paymenttype").ToString.Split("~")(0)
            BankId = dspurmast.Tables(1).Rows(0)("BANKID").ToString.Split("~")(0)
            nom1 = dspurmast.Tables(1).Rows(0)("nom1").ToString.Split("~")(0)
            nom2 = dspurmast.Tables(1).Rows(0)("nom2").ToString.Split("~")(0)
            nom3 = dspurmast.Tables(1).Rows(0)("nom3").ToString.Split("~")(0)
            nomper1 = dspurmast.Tables(1).Rows(0)("nomper1").ToString.Split("~")(0)
            nomper2 = dspurmast.Tables(1).Rows(0)("nomper2").ToString.Split("~")(0)
            nomper3 = dspurmast.Tables(1).Rows(0)("nomper3").ToString.Split("~")(0)
            ' The SIP fields use the same before-the-first-tilde rule and are sent as text, not
            ' converted to dates or numbers here.
            SipFreq = dspurmast.Tables(1).Rows(0)("sip_freq").ToString.Split("~")(0)
            SipStrtDate = dspurmast.Tables(1).Rows(0)("sip_strtdate").ToString.Split("~")(0)
            SipEndDate = dspurmast.Tables(1).Rows(0)("sip_enddt").ToString.Split("~")(0)
            SipAmt = dspurmast.Tables(1).Rows(0)("sip_amt").ToString.Split("~")(0)

            ' Arguments are positional and must match savePurchaseData's parameter order exactly,
            ' because every parameter is a String and a misplaced value would not be caught at
            ' compile time.
            dspur = savePurchaseData(FundCode, SchemeCode, PlanCode, OptionCode, folio, Amount, AgentCode, SubBroker,
                    ChequeNo, ChequeDate, PaymentType, BankId, BankAcno, UserId, BranchName, PanNo, Mstatus,
                    Fname, Mname, Lname, MailId, MapinId, EntBy, TrDate, EntDate, RTGSAcctype,
                    EuinNo, EuinFlag, EuinOpt, EuinSubArnCode, DpId, ClientId, AllotmentMode, ProxyBranch, ErrNo, ErrMsg, Imeino,
                    nom1, nom2, nom3, nomper1, nomper2, nomper3,
                    SipFreq, SipStrtDate, SipEndDate, SipAmt,
                    DistFlag, customfund, RTGS_NEFT_UTR_No, RTGS_NEFT_Amount, RTGS_NEFT_Date, RTGS_NEFT_Bank_name_scheme, RTGS_NEFT_Investor_account_no, RTGS_NEFT_Investor_bank_IFSC, RTGS_NEFT_Bank_Name)

            If dspur.Tables.Count > 0 Then
                Dim dspur1 As New DataSet
                ' Error_code "0" in the first result table marks a successful save. The reference
                ' number for the follow-up lookup comes from the second table, so a successful
                ' save must return two tables. Because this uses And rather than AndAlso, both
                ' sides are evaluated.
                If dspur.Tables.Count > 0 And dspur.Tables(0).Rows(0)("Error_code") = "0" Then
                    dspur1 = fun_GetPurPending(FundCode, dspur.Tables(1).Rows(0)("REFNO"))
                    Dim proceed As String
                    ' "A" and "W" are compared case-sensitively, while "G" and "M" are upper-cased
                    ' first. So "g" or "m" qualifies, but "a" or "w" does not and skips the URL
                    ' and the hand-off below.
                    If DistFlag = "A" Or DistFlag = "W" Or DistFlag.ToString().ToUpper() = "G" Or DistFlag.ToUpper = "M" Then

                        ' In VB, a String compared with Nothing matches the empty string, so an
                        ' empty folio takes the Else branch. For example, folio "" produces a URL
                        ' without the folio parameter, and folio "0" does the same.
                        If trtype.ToUpper = "P" And folio <> "0" And folio <> Nothing Then
                            ' A distributor flag of M with custom fund "117" uses the alternate
                            ' proceed URL setting as the whole base, with no page name added and
                            ' no folio parameter.
                            If DistFlag.ToUpper = "M" And customfund = "117" Then
                                proceed = ConfigurationManager.AppSettings("ProceedUrl_mirae") + "?Mob=" + obj1.Encode(trtype) + "&qparam=" + obj1.Encode(refno) + "&InvDistFlag=" + obj1.Encode(DistFlag)
                            Else
                                ' The general setting is used as a prefix and the confirmation
                                ' page name is appended, so the configured value needs its
                                ' trailing separator.
                                proceed = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(trtype) + "&qparam=" + obj1.Encode(refno) + "&InvDistFlag=" + obj1.Encode(DistFlag) + "&folio=" + obj1.Encode(folio)
                            End If
                        Else
                            If DistFlag.ToUpper = "M" And customfund = "117" Then
                                proceed = ConfigurationManager.AppSettings("ProceedUrl_mirae") + "?Mob=" + obj1.Encode(trtype) + "&qparam=" + obj1.Encode(refno) + "&InvDistFlag=" + obj1.Encode(DistFlag)
                            Else
                                proceed = ConfigurationManager.AppSettings("proceedurl") + "MobilePurchaseConfirmation1.aspx?Mob=" + obj1.Encode(trtype) + "&qparam=" + obj1.Encode(refno) + "&InvDistFlag=" + obj1.Encode(DistFlag)
                            End If
                        End If

                        ' The pending-purchase data, the built URL and the caller's identifiers
                        ' are passed on. Os defaults to "" when the caller omits it.
                        SentpurchasemailRed_distributor(dspur1, FundCode, folio, proceed, "", trtype, DistFlag, refno, PanNo, UserId, customfund, Os)

                    End If

                    ' On success the caller gets the reloaded pending record, not the save result,
                    ' whether or not the distributor flag matched.
                    Return dspur1

                End If
                Return dspur
            End If

        Else
            ' The redemption result is checked but not returned, so this branch ends the function
            ' with Nothing.
            Dim dsTrasac As DataSet = ConfirmRedemption(hdnId)
            If dsTrasac.Tables(0).Rows(0)("Error_Message").ToString = "Success" Then
            End If
        End If

    End Function

    ''' <summary>
    ''' Runs KTrack_AddPurSave_V17 with every purchase field as a typed parameter and returns the
    ''' resulting DataSet. On any exception, including a bad amount or date string, it logs and
    ''' returns Nothing.
    ''' </summary>
    Function savePurchaseData(ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_Amount As String, ByVal i_Agent As String, ByVal i_SubBroker As String, ByVal i_Chqno As String, ByVal i_Chqdt As String, ByVal i_Chqtype As _
                          String, ByVal i_Chqbank As String, ByVal i_Bankacno As String, ByVal i_Userid As String, ByVal i_BranchName As String, ByVal i_Pangno As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Mailid As String, _
                          ByVal i_Mapinid As String, ByVal i_entby As String, ByVal i_trdt As String, ByVal i_entdt As String, ByVal i_RTGSAcctype As String, ByVal i_EUINno As String, ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_dpid As String, _
                          ByVal i_clientid As String, ByVal i_allotmentmode As String, ByVal i_proxybranch As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal Imeino As String, ByVal nom1 As String, ByVal nom2 As String, ByVal nom3 As String, ByVal nomper1 As String, ByVal nomper2 As String,
                          ByVal nomper3 As String, ByVal sipfreq As String, ByVal sipstrtdate As String, ByVal sipenddt As String, ByVal sipamt As String, ByVal DistFlag As String, ByVal customfund As String, ByVal RTGS_NEFT_UTR_No As String, ByVal RTGS_NEFT_Amount As String, ByVal RTGS_NEFT_Date As String, ByVal RTGS_NEFT_Bank_name_scheme As String, ByVal RTGS_NEFT_Investor_account_no As String, ByVal RTGS_NEFT_Investor_bank_IFSC As String, ByVal RTGS_NEFT_Bank_Name As String) As DataSet

        Try

            Dim cnStr As String
            Dim cn As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim Input As String
            Dim cmd As SqlCommand
            Dim Finalinput As String
            Dim RTGS_NEFT_Amount_Amount As Decimal
            ' Input and Finalinput collect the arguments as one labelled string; in this function
            ' they are only built.
            Input = "@i_Fund : " & i_Fund & " :@i_Scheme" & i_Scheme
            Input = Input & " @i_Plan= " & i_Plan & " :@i_Option := " & i_Option & " :@i_Acno :=" & i_Acno & " : @i_Amount :=" & i_Amount
            Input = Input & " : @i_Agent :=" & i_Agent & " : @i_SubBroker : =" & i_SubBroker & " : @i_Chqno : =" & i_Chqno & " :@i_Chqdt :=" & i_Chqdt
            Input = Input & ": @i_Chqtype : =" & i_Chqtype & " : @i_Chqbank : =" & i_Chqbank & " : @i_Bankacno : =" & i_Bankacno & " : @i_Userid :=" & i_Userid
            Input = Input & " :@i_BranchName : = " & i_BranchName & " : @i_Pangno :=" & i_Pangno & " :@i_Mstatus :=" & i_Mstatus & " :@i_Fname :=" & i_Fname
            Input = Input & "@i_Mname=" & i_Mname & "@i_Lname=" & i_Lname & "@i_Mailid=" & i_Mailid & "@i_Mapinid=" & i_Mapinid & _
            "@i_entby=" & i_entby & "@i_trdt= " & i_trdt & "@i_entdt= " & i_entdt & "@i_RTGSAcctype= " & i_RTGSAcctype & "@i_EUINno= " & i_EUINno & _
            "@i_EUINflag= " & i_EUINflag & "@i_EUINopt= " & i_EUINopt & "@i_EUINsubarncode= " & i_EUINsubarncode & "@i_dpid= " & i_dpid & _
            "@i_clientid= " & i_clientid & "@i_allotmentmode= " & i_allotmentmode & "@i_proxybranch= " & i_proxybranch & "@InvDistFlag=" & DistFlag & "@o_ErrNo= " & o_ErrNo & "@o_ErrMsg= " & o_ErrMsg
            Finalinput = Input & "@Imeino =" & Imeino

            cmd = New SqlCommand

            Dim Connection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            ' The app setting is passed through TamperProofStringDecode with a key before it is
            ' used as the connection string, the same way as in fun_GetPurPending.
            cnStr = TamperProofStringDecode(Connection, "KBCONSTR")
            cn = New SqlConnection(cnStr)
            ' An empty amount becomes 0. Other text goes through implicit Decimal conversion, which
            ' keeps any fractional part: "1500.50" gives 1500.50. Text that is not
            ' numeric throws, and the function returns Nothing.
            RTGS_NEFT_Amount_Amount = If(RTGS_NEFT_Amount = "", 0, RTGS_NEFT_Amount)
            ' Fill opens and closes the connection itself, which is why the code never calls Open
            ' or Close on cn.
            da = New SqlDataAdapter("KTrack_AddPurSave_V17", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' For VarChar input parameters with an explicit size, longer values are cut to that
            ' size when sent. For example, a custom fund of more than 10 characters reaches the
            ' procedure as its first 10.
            da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = i_Fund
            da.SelectCommand.Parameters.Add("@i_Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            da.SelectCommand.Parameters.Add("@i_Plan", SqlDbType.VarChar, 150).Value = i_Plan
            da.SelectCommand.Parameters.Add("@i_Option", SqlDbType.VarChar, 150).Value = i_Option
            da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 150).Value = i_Acno
            da.SelectCommand.Parameters.Add("@i_Amount", SqlDbType.VarChar, 150).Value = i_Amount
            da.SelectCommand.Parameters.Add("@i_Agent", SqlDbType.VarChar, 150).Value = i_Agent
            da.SelectCommand.Parameters.Add("@i_SubBroker", SqlDbType.VarChar, 150).Value = i_SubBroker
            da.SelectCommand.Parameters.Add("@i_Chqno", SqlDbType.VarChar, 150).Value = i_Chqno
            ' The string is converted to DateTime when the command runs, so text that does not
            ' parse makes Fill throw and ends in the Catch. The size argument has no effect for
            ' DateTime.
            da.SelectCommand.Parameters.Add("@i_Chqdt", SqlDbType.DateTime, 150).Value = i_Chqdt
            da.SelectCommand.Parameters.Add("@i_Chqtype", SqlDbType.VarChar, 150).Value = i_Chqtype
            da.SelectCommand.Parameters.Add("@i_Chqbank", SqlDbType.VarChar, 150).Value = i_Chqbank
            da.SelectCommand.Parameters.Add("@i_Bankacno", SqlDbType.VarChar, 150).Value = i_Bankacno
            da.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = i_Userid
            da.SelectCommand.Parameters.Add("@i_BranchName", SqlDbType.VarChar, 150).Value = i_BranchName
            da.SelectCommand.Parameters.Add("@i_Pangno", SqlDbType.VarChar, 150).Value = i_Pangno
            da.SelectCommand.Parameters.Add("@i_Mstatus", SqlDbType.VarChar, 150).Value = i_Mstatus
            da.SelectCommand.Parameters.Add("@i_Fname", SqlDbType.VarChar, 150).Value = i_Fname
            da.SelectCommand.Parameters.Add("@i_Mname", SqlDbType.VarChar, 150).Value = i_Mname
            da.SelectCommand.Parameters.Add("@i_Lname", SqlDbType.VarChar, 150).Value = i_Lname
            da.SelectCommand.Parameters.Add("@i_Mailid", SqlDbType.VarChar, 150).Value = i_Mailid
            da.SelectCommand.Parameters.Add("@i_Mapinid", SqlDbType.VarChar, 150).Value = i_Mapinid
            da.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 150).Value = i_entby
            ' Both dates come from the same EntDt column in btnConfirmpayfn, so trade date and
            ' entry date are always equal on this path.
            da.SelectCommand.Parameters.Add("@i_trdt", SqlDbType.DateTime, 150).Value = i_trdt
            da.SelectCommand.Parameters.Add("@i_entdt", SqlDbType.DateTime, 150).Value = i_entdt
            da.SelectCommand.Parameters.Add("@i_RTGSAcctype", SqlDbType.VarChar, 150).Value = i_RTGSAcctype
            da.SelectCommand.Parameters.Add("@i_EUINno", SqlDbType.VarChar, 150).Value = i_EUINno
            da.SelectCommand.Parameters.Add("@i_EUINflag", SqlDbType.VarChar, 150).Value = i_EUINflag
            da.SelectCommand.Parameters.Add("@i_EUINopt", SqlDbType.VarChar, 150).Value = i_EUINopt
            da.SelectCommand.Parameters.Add("@i_EUINsubarncode", SqlDbType.VarChar, 150).Value = i_EUINsubarncode
            da.SelectCommand.Parameters.Add("@i_dpid", SqlDbType.VarChar, 150).Value = i_dpid
            da.SelectCommand.Parameters.Add("@i_clientid", SqlDbType.VarChar, 150).Value = i_clientid
            da.SelectCommand.Parameters.Add("@i_allotmentmode", SqlDbType.VarChar, 150).Value = i_allotmentmode
            da.SelectCommand.Parameters.Add("@i_proxybranch", SqlDbType.VarChar, 150).Value = i_proxybranch
            da.SelectCommand.Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 150).Value = DistFlag
            ' The error number and message are sent as ordinary input values, not as Output
            ' parameters. The procedure's result comes back only through the returned tables.
            da.SelectCommand.Parameters.Add("@o_ErrNo", SqlDbType.VarChar, 150).Value = o_ErrNo
            da.SelectCommand.Parameters.Add("@o_ErrMsg", SqlDbType.VarChar, 150).Value = o_ErrMsg

            da.SelectCommand.Parameters.Add("@Imeino", SqlDbType.VarChar, 150).Value = Imeino
            da.SelectCommand.Parameters.Add("@nom1", SqlDbType.VarChar, 100).Value = nom1
            da.SelectCommand.Parameters.Add("@nom2", SqlDbType.VarChar, 150).Value = nom2
            da.SelectCommand.Parameters.Add("@nom3", SqlDbType.VarChar, 150).Value = nom3
            da.SelectCommand.Parameters.Add("@nomper1", SqlDbType.VarChar, 150).Value = nomper1
            da.SelectCommand.Parameters.Add("@nomper2", SqlDbType.VarChar, 150).Value = nomper2
            da.SelectCommand.Parameters.Add("@nomper3", SqlDbType.VarChar, 150).Value = nomper3
            da.SelectCommand.Parameters.Add("@sip_freq", SqlDbType.VarChar, 50).Value = sipfreq
            da.SelectCommand.Parameters.Add("@sip_strtdate", SqlDbType.VarChar, 150).Value = sipstrtdate
            da.SelectCommand.Parameters.Add("@sip_enddt", SqlDbType.VarChar, 150).Value = sipenddt
            ' sip_amt allows only 15 characters, fewer than most fields here, so a longer amount
            ' string is shortened before it reaches the procedure.
            da.SelectCommand.Parameters.Add("@sip_amt", SqlDbType.VarChar, 15).Value = sipamt
            da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_UTR_No", SqlDbType.VarChar, 20).Value = RTGS_NEFT_UTR_No
            ' The converted decimal amount is sent, not the text the caller supplied.
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_Amount", SqlDbType.VarChar, 30).Value = RTGS_NEFT_Amount_Amount
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_Date", SqlDbType.VarChar, 30).Value = RTGS_NEFT_Date
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_Bank_name_scheme", SqlDbType.VarChar, 200).Value = RTGS_NEFT_Bank_name_scheme
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_Investor_account_no", SqlDbType.VarChar, 25).Value = RTGS_NEFT_Investor_account_no
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_Investor_bank_IFSC", SqlDbType.VarChar, 25).Value = RTGS_NEFT_Investor_bank_IFSC
            da.SelectCommand.Parameters.Add("@RTGS_NEFT_Bank_Name", SqlDbType.VarChar, 200).Value = RTGS_NEFT_Bank_Name
            ' CommandTimeout is in seconds, so the procedure may run for about 16 minutes before
            ' the call fails.
            da.SelectCommand.CommandTimeout = 1000


            da.Fill(ds)

            ' Renaming by position lets later code use either index or name. If Fill returns no
            ' tables, Tables(0) throws, and the Catch makes the function return Nothing.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If


            Return ds

        Catch ex As Exception
            ' The exception is logged here; since no Return follows, the caller receives Nothing.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "KTrack_AddPurSave_V17", i_Fund & "," & i_Acno)
            ' Clears the class-level params field after a failure.
            params = Nothing
        Finally

            ' Runs on every exit, success or failure, and resets the class-level dsSub field.
            dsSub = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs Ktrack_GetPurPending_V17 for one fund and reference number and returns its tables under
    ''' the standard names. In btnConfirmpayfn the reference number comes from the second table of a
    ''' successful save.
    ''' </summary>
    Public Function fun_GetPurPending(ByVal Fund As String, ByVal Tranref As String) As DataSet
        Try

            Dim cnStr As String
            Dim cn As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim cmd As New SqlCommand

            Dim Connection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            cnStr = TamperProofStringDecode(Connection, "KBCONSTR")

            cn = New SqlConnection(cnStr)
            da = New SqlDataAdapter("Ktrack_GetPurPending_V17", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = Fund
            da.SelectCommand.Parameters.Add("@i_refno", SqlDbType.VarChar, 150).Value = Tranref

            ' This uses the same 1000-second timeout and positional table naming as
            ' savePurchaseData.
            da.SelectCommand.CommandTimeout = 1000


            da.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds

        Catch ex As Exception
            ' No logging happens here; any failure simply makes the function return Nothing.
            params = Nothing

        Finally

            ' Like savePurchaseData, this resets the shared dsSub field on every exit.
            dsSub = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs KTrack_RedmptionPurConfirm_V17 for one transaction id and returns its tables under the
    ''' standard names. btnConfirmpayfn reads Error_Message from the first row of the first table.
    ''' </summary>
    Public Function ConfirmRedemption(ByVal i_tranref As String) As DataSet
        Try
            Dim cnStr As String
            Dim cn As SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Dim cmd As New SqlCommand

            Dim Connection As String = ConfigurationManager.AppSettings("KBOLT").ToString
            ' The setting value is passed straight to SqlConnection here, without the decode step
            ' used by the other two helpers.
            cnStr = Connection

            cn = New SqlConnection(cnStr)
            da = New SqlDataAdapter("KTrack_RedmptionPurConfirm_V17", cn)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@i_Tranid", SqlDbType.VarChar, 150).Value = i_tranref
            da.SelectCommand.CommandTimeout = 1000
            ' Fill manages the connection here too. A failure in Fill or in the table renaming
            ' below makes the function return Nothing.
            da.Fill(ds)

            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds

        Catch ex As Exception
            ' As in fun_GetPurPending, the exception is dropped and Nothing is returned.
            params = Nothing
        Finally

            ' This resets the same shared dsSub field as the other helpers on every exit.
            dsSub = Nothing
        End Try
    End Function
End Class
