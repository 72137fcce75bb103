Imports DotNetIntegrationKit
Imports System.Security.Cryptography
Imports System.IO
Imports System.Web

Partial Public Class mobilePurchaseConfirmation_new
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set only in Page_Load's catch block, for any exception other than a thread abort; once set,
    ''' the page redirects to the general error page after the try block.
    ''' </summary>
    Dim booError As Boolean = False

    Dim objdsInfo As New DataSet
    Dim dsInfo As New DataSet
    ''' <summary>
    ''' Each database call in this page uses this helper's TamperProofStringDecode with the
    ''' "KBCONSTR" key to turn the encoded connection setting into a real connection string.
    ''' </summary>
    Dim objdata As New GetData
    ''' <summary>
    ''' Filled from the trtype column in Page_Load; compared with "ADD" to decide whether payment
    ''' type "I" is handled.
    ''' </summary>
    Public TransactionType As String
    Dim PostUrl As String
    Dim PaymentType As String
    Dim ReturnUrl As String
    Dim FormatedNAVDt As String
    Dim strPDF As String
    Dim Category As String
    Dim MailID As String
    Dim cfund As String
    Dim strfund As String
    Dim BankID As String
    Dim pinfo1 As String
    Dim txtMerchantUserRefNo As String
    ''' <summary>
    ''' The additional_info values are positional fields of the pipe-delimited payment message built
    ''' in Page_Load, so their order in that string matters.
    ''' </summary>
    Dim additional_info1, additional_info2, additional_info3, additional_info4, additional_info5, additional_info6, additional_info7, additional_info8, additional_info9, additional_info10, data As String
    Dim sourceid, billerid, txn_amount, Bankingtype As String
    Dim RU, arncode, subarn, subbroker, euin, euindeclaration, amount, entby As String
    Dim txtBankID As String
    ''' <summary>
    ''' Set to Now in Page_Load and sent as additional_info8 in the 14-digit yyyyMMddHHmmss form.
    ''' </summary>
    Dim TrsSavedDate As DateTime
    ''' <summary>
    ''' Comes from the Mchksumid column of the merchant row; while it is Nothing, no checksum is
    ''' made and msg is not filled.
    ''' </summary>
    Dim Cheksumkey As String
    ''' <summary>
    ''' GenerateCheckSum(data, key) returns the value appended after the final pipe of msg.
    ''' </summary>
    Dim objChecksum As New SHASample
    Dim ChecksumValue As String
    ''' <summary>
    ''' Shared by GetTransactiondetails and Get_merchantlist. Each replaces it with a new DataSet,
    ''' returns it, then clears the field in Finally. The caller keeps the returned reference, so
    ''' the field is Nothing between calls.
    ''' </summary>
    Dim dsSub As New DataSet
    Dim params As New ArrayList
    Dim add_info7 As String
    ''' <summary>
    ''' Read once per page instance in the constructor and decoded again on every database call.
    ''' </summary>
    Dim encodedConnection As String
    Dim pfund As String
    Dim pscheme As String
    Dim pplan As String
    Dim poption As String
    Dim pacno As String
    Dim pamount As String
    Dim pagent As String
    Dim requesttype As String
    Dim merchantcode As String
    Dim MerchantTxnRefNo As String
    Dim customerName As String
    Dim Currencycode As String
    Dim Email As String
    Dim mobile As String
    Dim IsKey As String
    Dim IsIv As String
    Dim fund As String
    Dim folio As String
    Dim panno As String
    Dim qparam As String
    Dim dsconfdata As DataSet
    Dim qparam1 As String()
    Dim CurDate As DateTime
    Dim NAVDate As DateTime
    Dim a1 As ArrayList


    ''' <summary>
    ''' ToString on a missing "KBOLT" setting throws, so the page cannot be constructed without that
    ''' key.
    ''' </summary>
    Sub New()
        encodedConnection = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
    End Sub
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init

    End Sub
    ''' <summary>
    ''' Only two assignments take effect: hdnTrtype gets the trimmed trtype and hdnId gets ID, both
    ''' from the first row of the first table. An empty table throws here.
    ''' </summary>
    Sub Bindqstr(ByVal ds As DataSet)
        Dim qparam = hdnQparam.Value
        Dim str As String

        If (ds.Tables(0).Columns.Contains("EuinCode")) Then
        End If
        hdnTrtype.Value = Trim(ds.Tables(0).Rows(0).Item("trtype").ToString)
        If hdnTrtype.Value.ToString = "R" Then
        ElseIf hdnTrtype.Value.ToString = "S" Then
        ElseIf hdnTrtype.Value.ToString = "P" Then
        End If
        hdnId.Value = ""
        hdnId.Value = ds.Tables(0).Rows(0).Item("ID").ToString
        If (ds.Tables(0).Columns.Contains("EuinValid")) Then
            If (ds.Tables(0).Rows(0).Item("EuinValid").ToString = "N") Then
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the pending-purchase procedure keyed by fund and IHNO with a long command timeout. When
    ''' two or more result sets come back, the first two are named Dtinformation and DtData;
    ''' otherwise only the first is named. Any exception, including a failed connection or no result
    ''' set at all, is swallowed, and the caller then gets Nothing.
    ''' </summary>
    Function fun_GetPurPending_ByIHNO(ByVal Fund As String, ByVal Tranref As String) As DataSet
        Dim ds As New DataSet
        Try
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using da As New SqlClient.SqlDataAdapter("Ktrack_GetPurPending_byihno_V17", Sqlcon)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = Fund
                    da.SelectCommand.Parameters.Add("@i_ihno", SqlDbType.VarChar, 150).Value = Tranref
                    da.SelectCommand.CommandTimeout = 1000
                    da.Fill(ds)
                    If ds.Tables.Count > 1 Then
                        ds.Tables(0).TableName = "Dtinformation"
                        ds.Tables(1).TableName = "DtData"
                    Else
                        ds.Tables(0).TableName = "Dtinformation"
                    End If
                End Using
            End Using
            Return ds
        Catch ex As Exception
        Finally
            ' The Return value is already taken before Finally runs, so clearing the local here
            ' does not take the DataSet away from the caller.
            ds = Nothing
        End Try
    End Function
    Function fun_GetPurPending(ByVal Fund As String, ByVal Tranref As String) As DataSet
        Dim ds As New DataSet
        Try
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using da As New SqlClient.SqlDataAdapter("Ktrack_GetPurPending_V17", Sqlcon)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 150).Value = Fund
                    da.SelectCommand.Parameters.Add("@i_refno", SqlDbType.VarChar, 150).Value = Tranref
                    da.SelectCommand.CommandTimeout = 1000
                    da.Fill(ds)
                    If ds.Tables.Count > 1 Then
                        ds.Tables(0).TableName = "Dtinformation"
                        ds.Tables(1).TableName = "DtData"
                    Else
                        ds.Tables(0).TableName = "Dtinformation"
                    End If
                End Using
            End Using
            Return ds
        Catch ex As Exception
        Finally
            ds = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Takes its transaction type from hdnTrtype, so Page_Load has to set that field from the "Mob"
    ''' query value before calling this. On any error the result is Nothing.
    ''' </summary>
    Public Function GetTransactiondetails(ByVal RefNo As String) As DataSet
        Try
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))

                Using da As New SqlClient.SqlDataAdapter("Ktrack_Txndata_woIHNO_v17", Sqlcon)

                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@i_refno", SqlDbType.VarChar, 10).Value = RefNo
                    da.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 5).Value = hdnTrtype.Value
                    dsSub = New DataSet
                    da.Fill(dsSub)
                End Using
            End Using

            Return dsSub
        Catch ex As Exception
        Finally
            dsSub = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Passes the string to the scalar SQL function dbo.StrDec on the "MFDWEB" connection and
    ''' returns the first cell as text. Nothing is sent as "", and any failure returns Nothing.
    ''' </summary>
    Public Function FnDecrypt(str As String) As String
        Dim ds As New DataSet
        Try
            Dim strdb As String = Convert.ToString(System.Configuration.ConfigurationManager.AppSettings("MFDWEB"))
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(strdb, "KBCONSTR"))
                Using da As New SqlClient.SqlDataAdapter("select dbo.[StrDec]  (@str) ", Sqlcon)
                    da.SelectCommand.Parameters.AddWithValue("@str", If(str, ""))
                    da.Fill(ds)
                    Return ds.Tables(0).Rows(0).Item(0).ToString()
                End Using
            End Using
        Catch ex As Exception
        Finally
            ds = Nothing
        End Try
    End Function
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' In VB a string compared with Nothing is treated as "", so an empty or failed decrypt
        ' counts as no value. Each query value is decrypted twice: once for the test and once for
        ' the assignment, which means two database round trips.
        If (FnDecrypt(Convert.ToString(Request.QueryString("Mob"))) <> Nothing) Then
            hdnTrtype.Value = FnDecrypt(Convert.ToString(Request.QueryString("Mob")))
        End If
        If (FnDecrypt(Convert.ToString(Request.QueryString("qparam"))) <> Nothing) Then
            hdnQparam.Value = FnDecrypt(Convert.ToString(Request.QueryString("qparam").TrimEnd().TrimStart()))
        End If
        Dim ds As New DataSet
        ' If qparam decrypted to nothing, ds stays an empty DataSet. The "P" branch below then
        ' fails on ds.Tables(0), and the page ends on the error page.
        If hdnQparam.Value <> Nothing Then

            ds = GetTransactiondetails(Convert.ToString(hdnQparam.Value))
            If ds IsNot Nothing AndAlso Not ds.Tables.Count = 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    pfund = ds.Tables(0).Rows(0).Item("i_Fund").ToString()
                    ' The whole transaction DataSet is kept in session under "qparam" for later
                    ' pages.
                    Session("qparam") = ds
                End If
            End If
        End If
        dsconfdata = New DataSet
        ' Only transaction type "P" is processed; for any other type the page renders without
        ' building a payment request.
        If hdnTrtype.Value = "P" Then
            Try
                qparam = hdnQparam.Value
                btnConfirmpay.Attributes.Add("OnClick", "javascript:sebi();")
                qparam1 = hdnQparam.Value.Split("|"c)

                fund = ds.Tables(0).Rows(0)("i_Fund").ToString()
                ' The fund code is put in session here because the Select Case, the merchant
                ' lookup and the "166" check below all read it back from session.
                Session("fundcode") = fund
                panno = ds.Tables(0).Rows(0)("PanNo").ToString()
                folio = ds.Tables(0).Rows(0)("i_Acno").ToString()
                Session("acno") = folio
                arncode = ds.Tables(0).Rows(0)("ARNCode").ToString()
                subarn = ds.Tables(0).Rows(0)("ARNCode").ToString()
                subbroker = ds.Tables(0).Rows(0)("Subbroker").ToString()
                euin = ds.Tables(0).Rows(0)("EuinCode").ToString()
                euindeclaration = ds.Tables(0).Rows(0)("EuinValid").ToString()
                amount = ds.Tables(0).Rows(0)("i_UntAmtValue").ToString()
                entby = ds.Tables(0).Rows(0)("EuinValid").ToString()
                btnConfirmpay.Attributes.Add("OnClick", "javascript:sebi();")
                TrsSavedDate = Now
                pgiaction.Value = ds.Tables(0).Rows(0)("Paymenttype").ToString
                cfund = Session("FType")
                PaymentType = ds.Tables(0).Rows(0)("Paymenttype").ToString
                TransactionType = ds.Tables(0).Rows(0)("trtype").ToString
                ' Maps the fund code to a fixed label; any code not listed gives "NA".
                Select Case Trim(Session("fundcode"))
                    Case "RMF"
                        strfund = "RELAINCEMF"
                    Case "101"
                        strfund = "CANROBECCOMF"
                    Case "107"
                        strfund = "BOBMF"
                    Case "118"
                        strfund = "EDELMF"
                    Case "123"
                        strfund = "QUANTUMMF"
                    Case "135"
                        strfund = "IDBIMF"
                    Case "130"
                        strfund = "PEERLESSMF"
                    Case Else
                        strfund = "NA"
                End Select
                Bankingtype = ds.Tables(0).Rows(0)("Paymenttype").ToString
                ' Payment type "I" combined with any transaction type other than "ADD" leaves the
                ' page unchanged. Every other combination goes on to the DCB/DC or UPI checks, and
                ' any other payment type does nothing.
                If Trim(PaymentType) = "I" And Trim(TransactionType) <> "ADD" Then
                Else
                    If Bankingtype = ("DCB") Or Bankingtype = ("DC") Then
                        sourceid = "NA"
                        billerid = "KARVYMFS"
                        ' Formats the amount to two decimals and removes grouping commas; for
                        ' example "12345.5" becomes "12,345.50" and then "12345.50".
                        txn_amount = Replace(FormatNumber(CDbl(amount), 2), ",", "")
                        ' The return address depends on EnvironmentFlag: "LIVE" uses a fixed
                        ' address, and anything else appends the page name to the "proceedurl"
                        ' setting.
                        If System.Configuration.ConfigurationManager.AppSettings("EnvironmentFlag") = "LIVE" Then
                            RU = "https://www.fundservices.example/live/InvestorServices/OnlinePurchase/mobilePaymentConfirmation_new.aspx"
                        Else
                            RU = System.Configuration.ConfigurationManager.AppSettings("proceedurl") & "mobilePaymentConfirmation_new.aspx"
                        End If

                        txtBankID = ds.Tables(0).Rows(0)("BANKID").ToString
                        ' BANKID is split on "~". Part 0 is the bank id, and part 2 becomes the
                        ' merchant user reference below; for "ABC~x~R1" these are "ABC" and "R1".
                        ' A value with fewer than three parts throws and ends on the error page.
                        BankID = txtBankID.Split("~"c)(0)
                        pinfo1 = ds.Tables(0).Rows(0)("i_Scheme").ToString() + ds.Tables(0).Rows(0)("i_Plan").ToString + ds.Tables(0).Rows(0)("i_Option").ToString()
                        ' Scheme, plan and option are joined with no separators and the row ID is
                        ' added; scheme "LF", plan "GP", option "G" and ID 123 give "LFGPG123".
                        additional_info1 = pinfo1 + ds.Tables(0).Rows(0)("ID").ToString()
                        additional_info2 = ds.Tables(0).Rows(0)("i_Acno").ToString()
                        additional_info3 = ds.Tables(0).Rows(0)("USERID").ToString()
                        additional_info4 = arncode
                        additional_info5 = fund
                        additional_info6 = "Liquid"
                        ' With Category fixed at "11", additional_info7 is "RESIDENT" on this
                        ' path.
                        Category = "11"
                        If Trim(Category) = "11" Then
                            additional_info7 = "RESIDENT"
                        ElseIf Trim(Category) = "21" Then
                            additional_info7 = "NRI-NRE"
                        Else
                            additional_info7 = "NRI-NRO"
                        End If
                        additional_info8 = Format(TrsSavedDate, "yyyyMMddHHmmss")
                        additional_info9 = ds.Tables(0).Rows(0)("i_Scheme").ToString()
                        additional_info10 = "NA"

                        '=================================Billdesk======================================================
                        Dim strPaymentState As String = "L"
                        Dim desc_strategy As String = "NA"
                        ' Builds a dash-joined composite; with RESIDENT, scheme "LF", plan "GP",
                        ' option "G" and ARN "A1" it gives "RESIDENT-LFGP-NA-G-A1-NA". This value,
                        ' not additional_info7, goes into the message.
                        add_info7 = additional_info7 + "-" + (ds.Tables(0).Rows(0)("i_Scheme").ToString()) + ds.Tables(0).Rows(0)("i_Plan").ToString() & "-NA-" & ds.Tables(0).Rows(0)("i_Option").ToString() & "-" & additional_info4 & "-NA"
                        txtMerchantUserRefNo = ds.Tables(0).Rows(0)("BANKID").ToString
                        ' The third "~" part of BANKID replaces the whole BANKID value assigned
                        ' just above.
                        txtMerchantUserRefNo = txtBankID.Split("~"c)(2)

                        hdnTrtype.Value = ds.Tables(0).Rows(0)("trtype").ToString
                        hdnId.Value = ds.Tables(0).Rows(0)("ID").ToString
                        ' The first merchant row for the fund overrides the default biller id and
                        ' supplies the checksum key. With no rows, the default biller id stays in
                        ' place and there is no key.
                        Dim dsnew As DataSet = Get_merchantlist(Session("fundcode").ToString())
                        If (dsnew.Tables.Count > 0 And dsnew.Tables(0).Rows.Count > 0) Then
                            billerid = dsnew.Tables(0).Rows(0).Item("Mid").ToString()
                            Cheksumkey = dsnew.Tables(0).Rows(0).Item("Mchksumid").ToString()
                        End If
                        additional_info6 = "LIQUID"
                        If (ds.Tables(0).Columns.Contains("EuinCode")) Then
                            txn_amount = ds.Tables(0).Rows(0)("i_UntAmtValue").ToString()
                        End If
                        ' The 22-field message differs only in the ninth field: "DIRECTD" when the
                        ' bank id, trimmed and compared without case, is "CMP", and "DIRECT"
                        ' otherwise. The checksum covers the exact field order, so fields cannot
                        ' be reordered.
                        If BankID.ToUpper.Trim = "CMP" Then
                            data = billerid & "|" & additional_info1 & "|" & txtMerchantUserRefNo & "|" & txn_amount & "|" & BankID & "|NA|NA|INR|DIRECTD|R|" & billerid.ToLower & "|NA|NA|F|" & additional_info2 & "|" & additional_info3 & "|" & additional_info4 & "|" & additional_info5 & "|" & additional_info6 & "|" & add_info7 & "|" + additional_info8 + "|" & RU
                        Else
                            data = billerid & "|" & additional_info1 & "|" & txtMerchantUserRefNo & "|" & txn_amount & "|" & BankID & "|NA|NA|INR|DIRECT|R|" & billerid.ToLower & "|NA|NA|F|" & additional_info2 & "|" & additional_info3 & "|" & additional_info4 & "|" & additional_info5 & "|" & additional_info6 & "|" & add_info7 & "|" + additional_info8 + "|" & RU

                        End If

                        Dim ihno As String = "TSGPG" & ds.Tables(0).Rows(0)("ID").ToString
                        ' msg carries the message plus "|" and its checksum. Without a key, msg
                        ' keeps its earlier value, and that earlier value is what gets tracked
                        ' below.
                        If Cheksumkey <> Nothing Then
                            ChecksumValue = objChecksum.GenerateCheckSum(data, Cheksumkey)
                            msg.Value = data + "|" + ChecksumValue
                        End If

                        Dim schemecode As String = ds.Tables(0).Rows(0)("i_Scheme").ToString
                        Dim plancode As String = ds.Tables(0).Rows(0)("i_Plan").ToString
                        Dim optioncode As String = ds.Tables(0).Rows(0)("i_Option").ToString
                        Dim agentcode As String = additional_info3
                        Dim bankacno As String = "213123"
                        Dim curDt As DateTime = Now.Date
                        Dim navDt As DateTime = curDt.Date
                        Dim navDtStr As String = navDt.ToString()
                        Dim valid As String = ""
                        Dim holdername As String = ds.Tables(0).Rows(0)("USERID").ToString()
                        Dim holder2name As String = ""
                        Dim pan1 As String = panno
                        Dim pan2 As String = ""
                        Dim pan3 As String = ""
                        Dim nom1name As String = ""
                        Dim nom1relation As String = ""
                        Dim nom2name As String = ""
                        Dim nom2relation As String = ""
                        Dim bankaccholdername As String = holdername
                        Dim holderdob As String = "05/12/2015"
                        Dim holder2dob As String = "05/12/2015"
                        Dim holdergurdian As String = ""
                        Dim euinvalid As String = ""
                        euinvalid = ""
                        Dim euindeclare As String
                        Dim holder2gurdian As String = ""
                        Dim nom1gurdian As String = ""
                        Dim nom2gurdian As String = ""
                        Dim nom3gurdian As String = ""
                        Dim accountyype As String = ""
                        Dim minor1acccname As String = ""
                        Dim paymtdesc As String = ""
                        Dim additional_info_final As String = fund + " ~ " + schemecode + " ~ " + plancode + " ~ " + optioncode + " ~ " + folio + " ~ " + amount + " ~ i_Agent ~ " + subbroker + " ~ " + bankacno + " ~ " + navDtStr + " ~  ~  ~ i_Bankacno ~ " + holdername + " ~ " + holder2name + " ~ " + pan1 + " ~ " + pan2 + " ~ " + pan3 + " ~ " + nom1name + " ~ " + nom1relation + " ~ " + nom2name + " ~ " + nom2relation + " ~ " + bankaccholdername + " ~ " + holderdob + " ~ " + holder2dob + " ~ " + holdergurdian + " ~ " + euin + " ~ " + euinvalid + " ~ " + euindeclare + " ~ " + holder2gurdian + " ~ " + nom1gurdian + " ~ " + nom2gurdian + " ~ " + nom3gurdian + " ~ " + accountyype + " ~ " + minor1acccname + " ~ " + paymtdesc

                        ' Prefers the forwarded-for header and falls back to REMOTE_ADDR. For
                        ' strings, VB treats Nothing as equal to "", so either test covers a
                        ' missing header.
                        Dim ipaddress As String = Request.ServerVariables("HTTP_X_FORWARDED_FOR")
                        If ipaddress = "" Or ipaddress Is Nothing Then ipaddress = Request.ServerVariables("REMOTE_ADDR")
                        Dim browserstr As String = String.Empty
                        browserstr = HttpContext.Current.Request.Browser.Browser.ToString()
                        ' Records the outgoing message with flag "INSERT", using additional_info1
                        ' as the application reference. Tracking errors are swallowed inside the
                        ' call, so they never stop the payment flow.
                        TrackbillDeskTransactions("INSERT", fund, additional_info1, ds.Tables(0).Rows(0)("ihno").ToString(), msg.Value.ToString(), ipaddress.ToString(), "KTRACK BILLDESK PAYMENT", browserstr)

                        ' Fund "166" also sends a request through DotNetIntegrationKit. It uses
                        ' its own return page and takes the merchant transaction reference from
                        ' the row's id column, replacing the qparam value set first.
                        If Trim(Session("fundcode")) = "166" Then
                            requesttype = "T"
                            merchantcode = "YOUR_MERCHANT_CODE"
                            Currencycode = "INR"
                            MerchantTxnRefNo = hdnQparam.Value
                            IsKey = "YOUR_ENCRYPTION_KEY"
                            IsIv = "YOUR_ENCRYPTION_IV"
                            RU = System.Configuration.ConfigurationManager.AppSettings("proceedurl") & "mobilePaymentConfirmation.aspx"

                            Email = Convert.ToString(ds.Tables(0).Rows(0)("Email"))
                            mobile = Convert.ToString(ds.Tables(0).Rows(0)("mobile"))
                            customerName = Convert.ToString(ds.Tables(0).Rows(0)("i_fname"))
                            MerchantTxnRefNo = CStr(ds.Tables(0).Rows(0)("id"))
                            Dim objInterKit As New DotNetIntegrationKit.RequestURL
                            Dim strMerchantCode As String
                            Dim strIs As String

                            ' For an amount of "500" this gives "FIRST_500_0.0".
                            Dim res_id As String = "FIRST_" + amount + "_0.0"
                            strIs = objInterKit.SendRequest(
                                                      requesttype,
                                                      merchantcode,
                                                      MerchantTxnRefNo,
                                                      customerName,
                                                      amount,
                                                      Currencycode,
                                                     txtMerchantUserRefNo,
                                                      RU,
                                                      RU,
                                                      hdnQparam.Value,
                                                      res_id,
                                                      Format(Now, "dd-MM-yyyy"),
                                                      Email,
                                                       mobile,
                                                        BankID,
                                                       customerName, "166", txtMerchantUserRefNo, IsKey, IsIv)

                            ' Despite its name, blnFatalError being True means a usable response.
                            ' A first reply without an "ERROR" prefix sets it True. "ERROR073"
                            ' triggers one retry with a dd/MM/yyyy date and "DCB" in place of
                            ' "166", and it becomes True only if the retry has no error. Any other
                            ' error code leaves it False.
                            Dim strError As String = strIs.ToUpper
                            Dim blnFatalError As Boolean = False
                            If strError.StartsWith("ERROR") Then
                                If strError = "ERROR073" Then
                                    blnFatalError = False
                                    strIs = objInterKit.SendRequest(
                                                      requesttype,
                                                      merchantcode,
                                                      MerchantTxnRefNo,
                                                      customerName,
                                                      amount,
                                                      Currencycode,
                                                      txtMerchantUserRefNo,
                                                      RU,
                                                      RU,
                                                      hdnQparam.Value,
                                                      res_id,
                                                       Format(Now, "dd/MM/yyyy"),
                                                        Email,
                                                       mobile,
                                                        BankID,
                                                       customerName, "DCB", txtMerchantUserRefNo, IsKey, IsIv)
                                    strError = strIs.ToUpper
                                    blnFatalError = Not strError.StartsWith("ERROR")
                                End If
                            Else
                                blnFatalError = True
                            End If

                            ' requesttype is always "T" on this path. On success, the merchant
                            ' code and keys go into session, and a self-submitting form that posts
                            ' to the returned string as its action is written into the response.
                            If requesttype.Trim = "T" Then
                                If blnFatalError = True Then
                                    Session("Merchant_Code") = merchantcode
                                    Session("IsKey") = IsKey
                                    Session("IsIv") = IsIv
                                    HttpContext.Current.Response.Write("<form name='s1_2' id='s1_2' action='" & strIs & "' method='post'> ")
                                    HttpContext.Current.Response.Write("<script type='text/javascript' language='javascript' >document.getElementById('s1_2').submit();")
                                    HttpContext.Current.Response.Write("</script>")
                                    HttpContext.Current.Response.Write("<script language='javascript' >")
                                    HttpContext.Current.Response.Write("</script>")
                                    HttpContext.Current.Response.Write("</form> ")
                                    ' An empty reply does not start with "ERROR", so it reaches
                                    ' this point. Opening the monthly file (named with the
                                    ' abbreviated month and four-digit year) only makes sure it
                                    ' exists, and that open throws if the LogFile folder is
                                    ' missing. The message is then written to a fixed log file,
                                    ' which is created first if needed.
                                    If strIs = "" Then
                                        Dim Logpath As String
                                        Logpath = "C:\PrisavoMfsLive\LogFile\" & " " & "Log.txt"
                                        Dim sw As StreamWriter = File.AppendText(AppDomain.CurrentDomain.BaseDirectory() & "\LogFile\Error" & Format((Now.Date), "MMMyyyy") & ".log")
                                        sw.Close()
                                        If Not File.Exists(Logpath) Then
                                            Try
                                                File.Create(Logpath).Dispose()
                                            Catch ex As Exception
                                                Trace.Warn("Error Creating Log File")
                                            End Try
                                            Dim swCreate As New StreamWriter(Logpath, True)
                                            swCreate.WriteLine(Environment.NewLine & "Error occured while sending mail. Email doesn't exist." & Environment.NewLine + "Error Date & Time: " & DateTime.Now)
                                            swCreate.Close()
                                        Else
                                            Dim sw1 As StreamWriter = File.AppendText(Logpath)
                                            sw1.WriteLine(Environment.NewLine & "No response from Tech Process on purchase confirmation. Error Date & Time: " & DateTime.Now)
                                            sw1.Close()
                                        End If
                                    Else
                                    End If
                                End If
                            Else
                            End If
                        End If
                    ElseIf ds.Tables(0).Rows(0)("paymenttype").ToString = "UPI" Then
                        ' Joins fund, amount, IHNO, UPI id and transaction type with "||", appends
                        ' a tamper-proof tag, and redirects with the result as the UPIKey query
                        ' value.
                        Dim str As String = TamperProofStringEncode((pfund & "||" & ds.Tables(0).Rows(0)("i_UntAmtValue").ToString() & "||" & ds.Tables(0).Rows(0)("IhNo").ToString() & "||" + ds.Tables(0).Rows(0)("UPIid") + "||" + hdnTrtype.Value), "YOUR_UPI_KEY")
                        Response.Redirect("https://api.fundservices.example/Investorpayment/InvestorServices/OnlinePurchase/UPIHOME.ASPX?UPIKey=" & str)
                    End If
                End If
            Catch ex As Exception
                ' Response.Redirect ends the request by aborting the thread, so that exception is
                ' ignored here and not treated as a page error.
                If ex.Message <> "Thread was being aborted." Then
                    booError = True
                    Session("Error") = ex
                End If
            End Try
            ' The exception is left in Session("Error") for the error page to read.
            If booError Then
                Response.Redirect("../General/ErrorPage.aspx")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the merchant rows for a fund from the stored procedure, with Mid and Mchksumid used
    ''' by Page_Load. On any error it returns Nothing.
    ''' </summary>
    Public Function Get_merchantlist(ByVal fund As String) As DataSet
        Try
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))

                Using da As New SqlClient.SqlDataAdapter("Ktrack_getMerchantDet_V17", Sqlcon)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@Fund", SqlDbType.VarChar, 50).Value = fund
                    dsSub = New DataSet
                    da.Fill(dsSub)
                End Using
            End Using
            Return dsSub
        Catch ex As Exception
        Finally
            dsSub = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Confirms a transaction by its id and names the result sets the same way as
    ''' fun_GetPurPending. Errors are swallowed, and the caller then gets Nothing.
    ''' </summary>
    Function ConfirmRedemption(ByVal i_tranref As String) As DataSet
        Dim ds As New DataSet
        Try
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using da As New SqlClient.SqlDataAdapter("KTrack_RedmptionPurConfirm_V17", Sqlcon)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@i_Tranid", SqlDbType.VarChar, 150).Value = i_tranref
                    da.SelectCommand.CommandTimeout = 1000
                    da.Fill(ds)
                    If ds.Tables.Count > 1 Then
                        ds.Tables(0).TableName = "Dtinformation"
                        ds.Tables(1).TableName = "DtData"
                    Else
                        ds.Tables(0).TableName = "Dtinformation"
                    End If
                End Using
            End Using
            Return ds
        Catch ex As Exception
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes a tracking row through the stored procedure; Fill is used only to run it, and the
    ''' returned tables are discarded. Field limits are 5 characters for fund, 25 for reference and
    ''' IHNO, and 650 for the message. Every exception is swallowed.
    ''' </summary>
    Sub TrackbillDeskTransactions(ByVal flag As String, ByVal fund As String, ByVal appno As String, ByVal ihno As String, ByVal billdeskstr As String, ByVal ip As String, ByVal remarks As String, ByVal browsername As String)
        Dim ds As DataSet
        Try
            ds = New DataSet
            Using Sqlcon As New Data.SqlClient.SqlConnection(objdata.TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using da As New SqlClient.SqlDataAdapter("Ktrack_billDesk_Transactions_Track_V17", Sqlcon)
                    da.SelectCommand.CommandType = CommandType.StoredProcedure
                    da.SelectCommand.Parameters.Add("@i_Flag", SqlDbType.VarChar, 10).Value = flag
                    da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 5).Value = fund
                    da.SelectCommand.Parameters.Add("@i_AppRefNo", SqlDbType.VarChar, 25).Value = appno
                    da.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 25).Value = ihno
                    da.SelectCommand.Parameters.Add("@i_BillDeskString", SqlDbType.VarChar, 650).Value = billdeskstr
                    da.SelectCommand.Parameters.Add("@i_IPAddress", SqlDbType.VarChar, 50).Value = ip
                    da.SelectCommand.Parameters.Add("@i_Remarks", SqlDbType.VarChar, 50).Value = remarks
                    da.SelectCommand.Parameters.Add("@i_BrowserName", SqlDbType.VarChar, 550).Value = browsername
                    da.SelectCommand.CommandTimeout = 1000
                    da.Fill(ds)
                    If ds.Tables.Count > 1 Then
                        If ds.Tables(0).Rows.Count > 0 Then
                            ds.Tables(0).TableName = "Dtinformation"
                            ds.Tables(1).TableName = "DtData"
                        Else
                            ds.Tables(0).TableName = "Dtinformation"
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Does not encrypt: it returns the Base64 of the UTF-8 value, then "-", then the Base64 of an
    ''' 8-byte MACTripleDES tag keyed with the 16-byte MD5 hash of the key. For example, "ab" gives
    ''' "YWI=" followed by "-" and a 12-character tag. Base64 never contains "-", so a reader can
    ''' split the two parts unambiguously.
    ''' </summary>
    Public Shared Function TamperProofStringEncode(value As String, key As String) As String
        Dim objMACTripleDES As New MACTripleDES()
        Dim objHashMD5 As New MD5CryptoServiceProvider()
        objMACTripleDES.Key = objHashMD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value)) + "-" + Convert.ToBase64String(objMACTripleDES.ComputeHash(System.Text.Encoding.UTF8.GetBytes(value)))
    End Function
End Class
