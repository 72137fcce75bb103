' Runs SQL Server stored procedures for portfolio returns, SIP registration, primary PAN updates
' and transaction confirmation, and returns each result as a DataSet. Every function reads an
' encoded connection setting from AppSettings, decodes it with TamperProofStringDecode and the
' "KBCONSTR" key, and fills a DataSet through a SqlDataAdapter. The adapter opens and closes the
' connection itself during Fill, so no function holds a connection between calls. Each function
' except SaveDTR_WEB names the first result table "Dtinformation" and any second one "DtData",
' which callers can look up by name. On any exception each function logs the inputs and returns
' the DataSet built by GetErrorcode(100, ...) instead of throwing.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.ServiceModel
Imports System.Data
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.IO.Compression
Imports System.Net.Mail
Imports System.Math
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports DotNetIntegrationKit
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Web.Security.AntiXss
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.pdf
Imports iTextSharp.text.xml
Imports System.Web.Services.WebService
Imports iTextSharp.text.html.simpleparser
Imports System.ServiceModel.Web
Imports Newtonsoft.Json

Partial Public Class GetData

    Private PaymentType As String

#Region "calucate fn"
    ''' <summary>
    ''' Runs the absolute/XIRR calculation procedure for one folio in one scheme, plan and option,
    ''' and returns its result tables.
    ''' </summary>
    Public Function GetPortfolioInvestmentDetails(ByVal fund As String, ByVal scheme As String, ByVal pln As String, ByVal opt As String, ByVal folio As String) As DataSet

        ' Any failure inside this block, from a missing setting to a timeout or an empty result,
        ' ends in the same error DataSet from the Catch block.
        Try
            Dim objEncodingVal As EncodingDecoding
            Dim dsEncodedPayload As System.Data.DataSet

            objEncodingVal = New EncodingDecoding
            dsEncodedPayload = New System.Data.DataSet
            Dim cmd = New SqlCommand
            Dim server As String = ""

            ' The AppSettings key is the trimmed fund code, so each fund can point at its own
            ' database; a fund with no matching key gives Nothing, and ToString then throws into
            ' the Catch block.
            server = ConfigurationManager.AppSettings(Trim(fund)).ToString

            Dim con = New SqlConnection(TamperProofStringDecode(server, "KBCONSTR"))
            Dim adp = New SqlDataAdapter("ktrack_calculation_absolute_xirr_V17", con)
            With adp.SelectCommand
                .CommandType = CommandType.StoredProcedure
                ' Each VarChar parameter is sized, and ADO.NET sends at most that many characters,
                ' so a longer fund or folio value reaches the procedure cut short.
                .Parameters.Add("@fund  ", SqlDbType.VarChar, 10).Value = fund
                .Parameters.Add("@scheme", SqlDbType.VarChar, 10).Value = scheme
                .Parameters.Add("@plan", SqlDbType.VarChar, 5).Value = pln
                .Parameters.Add("@opt", SqlDbType.VarChar, 5).Value = opt
                .Parameters.Add("@folio ", SqlDbType.VarChar, 30).Value = folio
                ' The timeout is 600 seconds (ten minutes), which gives a long-running calculation
                ' time to finish.
                .CommandTimeout = 600
            End With
            adp.Fill(dsEncodedPayload)
            ' When the procedure returns no result set, Tables(0) in the Else branch throws, and
            ' the caller gets the error DataSet.
            If dsEncodedPayload.Tables.Count > 1 Then
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
                dsEncodedPayload.Tables(1).TableName = "DtData"
            Else
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
            End If
            GetPortfolioInvestmentDetails = dsEncodedPayload

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "GetCalucateSIPEnddt", "Fund:- " & fund & "Frequency:-" & fund & "StartDate:-" & scheme & "Installments:-" & pln & opt & folio)
            GetPortfolioInvestmentDetails = GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

#End Region


#Region "SIP Register webfn"


    ''' <summary>
    ''' Registers a SIP by passing the form fields to the registration procedure; only the fields
    ''' added below are sent, and every value goes in as text except the two dates.
    ''' </summary>
    Public Function savedata_SIP(ByVal Reqno As String, ByVal Adminusername As String, ByVal Adminpassword As String, ByVal id As String, ByVal fund As String, ByVal folio As String, ByVal assettype As String, ByVal SchemeCode As String, ByVal brokercode As String, ByVal subbroker As String, ByVal euinno As String, ByVal euinDeclaration As String, ByVal frequency As String, ByVal SIPday As String, ByVal NoofInstalment As String, ByVal SIPStartDate As String, ByVal PerpetialSIP As String, ByVal SIPEndDate As String, ByVal ModeofPayment As String, ByVal BankName As String, ByVal EntBy As String, ByVal EntDt As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_Amount As String, ByVal i_Option As String, ByVal Invdistflag As String, ByVal subbrokerarn As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal Umrn As String) As DataSet

        Try
            Dim objEncodingVal As EncodingDecoding
            Dim dsEncodedPayload As System.Data.DataSet

            objEncodingVal = New EncodingDecoding
            dsEncodedPayload = New System.Data.DataSet
            Dim cmd = New SqlCommand
            ' SIP registration, purchase confirmation and SaveDTR_WEB all use the "KBOLT" setting,
            ' whatever the fund.
            Dim encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString
            Dim con = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim adp = New SqlDataAdapter("ktrack_sip_registration_V17", con)
            With adp.SelectCommand
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@id", SqlDbType.VarChar, 150).Value = id
                .Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = fund
                .Parameters.Add("@folio", SqlDbType.VarChar, 150).Value = folio
                .Parameters.Add("@assettype", SqlDbType.VarChar, 150).Value = assettype
                .Parameters.Add("@SchemeCode", SqlDbType.VarChar, 150).Value = SchemeCode
                .Parameters.Add("@brokercode", SqlDbType.VarChar, 150).Value = brokercode
                .Parameters.Add("@subbroker", SqlDbType.VarChar, 150).Value = subbroker
                .Parameters.Add("@euinno", SqlDbType.VarChar, 150).Value = euinno
                ' '' added euin validation fields change on july 27 2016
                .Parameters.Add("@euinDeclaration", SqlDbType.VarChar, 150).Value = euinDeclaration
                ' Only leading and trailing spaces are trimmed from frequency; a Nothing frequency
                ' throws here and is reported through the Catch block.
                .Parameters.Add("@frequency", SqlDbType.VarChar, 150).Value = frequency.Trim(" ")

                .Parameters.Add("@SIPday", SqlDbType.VarChar, 150).Value = SIPday
                .Parameters.Add("@NoofInstalment", SqlDbType.VarChar, 150).Value = NoofInstalment

                .Parameters.Add("@InvDistFlag", SqlDbType.VarChar, 150).Value = Invdistflag
                .Parameters.Add("@subbrokerarn", SqlDbType.VarChar, 60).Value = subbrokerarn
                ' An empty start date adds no @SIPStartDate parameter, so the procedure gets no
                ' value for it and falls back to its own default, if it has one.
                If SIPStartDate <> "" Then
                    ' Swaps the first two slash-separated parts, so "AA/BB/CCCC" becomes
                    ' "BB/AA/CCCC" before the string is bound to a DateTime parameter; input with
                    ' fewer than two slashes throws IndexOutOfRangeException.
                    Dim StrArr() As String = New String(4) {}
                    StrArr(0) = SIPStartDate.Split("/")(1)
                    StrArr(1) = "/"
                    StrArr(2) = SIPStartDate.Split("/")(0)
                    StrArr(3) = "/"
                    StrArr(4) = SIPStartDate.Split("/")(2)

                    SIPStartDate = String.Concat(StrArr)

                    .Parameters.Add("@SIPStartDate", SqlDbType.DateTime, 150).Value = SIPStartDate
                End If
                ' The end date gets the same part swap and the same omission when empty. A
                ' perpetual SIP may leave it blank.
                If SIPEndDate <> "" Then
                    Dim StrArr() As String = New String(4) {}
                    StrArr(0) = SIPEndDate.Split("/")(1)
                    StrArr(1) = "/"
                    StrArr(2) = SIPEndDate.Split("/")(0)
                    StrArr(3) = "/"
                    StrArr(4) = SIPEndDate.Split("/")(2)

                    SIPEndDate = String.Concat(StrArr)
                    .Parameters.Add("@SIPEndDate", SqlDbType.DateTime, 150).Value = SIPEndDate
                End If
                .Parameters.Add("@PerpetialSIP", SqlDbType.VarChar, 150).Value = PerpetialSIP
                .Parameters.Add("@ModeofPayment", SqlDbType.VarChar, 150).Value = ModeofPayment
                .Parameters.Add("@BankName", SqlDbType.VarChar, 150).Value = BankName
                .Parameters.Add("@EntBy", SqlDbType.VarChar, 150).Value = EntBy
                .Parameters.Add("@InstAmount", SqlDbType.VarChar, 150).Value = i_Amount
                .Parameters.Add("@Option", SqlDbType.VarChar, 150).Value = i_Option
                .Parameters.Add("@Schedule_Date", SqlDbType.VarChar, 100).Value = Scheduleddt

                ' '--CR-341 custom fund related changes
                .Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund

                '--for mandate umrn no
                .Parameters.Add("@umrn", SqlDbType.VarChar, 100).Value = Umrn
                ' The registration call may run for up to 1000 seconds before the command times
                ' out.
                .CommandTimeout = 1000
            End With
            adp.Fill(dsEncodedPayload)
            If dsEncodedPayload.Tables.Count > 1 Then
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
                dsEncodedPayload.Tables(1).TableName = "DtData"
            Else
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
            End If
            savedata_SIP = dsEncodedPayload

        Catch ex As Exception
            ' Builds a single name=value line for every field sent, so the log entry shows the
            ' exact request; the dates appear in swapped order if the swap had already run.
            Dim ErrorMsg As String = ""
            Dim Values() As String
            Values = {"@id=", id, ",@fund=", fund, ",@folio=", folio, ",@assettype=", assettype, ",@SchemeCode=", SchemeCode, ",@brokercode=", brokercode, ",@subbroker=", subbroker, ",@euinno=", euinno, ",@euinDeclaration=", euinDeclaration, ",@frequency=", frequency, ",@SIPday=", SIPday, ",@NoofInstalment=", NoofInstalment, ",@SIPStartDate=", SIPStartDate, ",@PerpetialSIP=", PerpetialSIP, ",@SIPEndDate=", SIPEndDate, ",@ModeofPayment=", ModeofPayment, ",@BankName=", BankName, ",@EntBy=", EntBy, ",@InstAmount=", i_Amount, ",@Option=", i_Option, ",@Umrn=", Umrn}
            ErrorMsg = String.Concat(Values)
            ' Logs under Reqno, and the same Reqno goes into the returned message, so a user's
            ' error code can be matched to this log line.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "ktrack_dist_signup ", ErrorMsg)

            savedata_SIP = GetErrorcode(100, "Error Code " & Reqno & " : Error occured while processing the Request")
        Finally

        End Try
    End Function

#End Region

#Region "updateprimarypan webfn"

    ''' <summary>
    ''' Sets the primary PAN for a user id under the given custom fund and returns the procedure's
    ''' result tables.
    ''' </summary>
    Public Function UpdatePrimaryPAN(ByVal PAN As String, ByVal Userid As String, ByVal customfund As String) As DataSet

        Try

            Dim objEncodingVal As EncodingDecoding
            Dim dsEncodedPayload As System.Data.DataSet

            objEncodingVal = New EncodingDecoding
            dsEncodedPayload = New System.Data.DataSet
            Dim cmd = New SqlCommand
            ' Uses a different connection setting from the SIP and transaction calls, so this
            ' procedure runs against another database.
            Dim encodedConnection = ConfigurationManager.AppSettings("KARVYMFS").ToString
            Dim con = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim adp = New SqlDataAdapter("ktrack_PrimaryPAN_V17", con)
            With adp.SelectCommand
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@pan", SqlDbType.VarChar, 20).Value = PAN
                .Parameters.Add("@userid", SqlDbType.VarChar, 50).Value = Userid
                .Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
                .CommandTimeout = 1000
            End With
            adp.Fill(dsEncodedPayload)
            If dsEncodedPayload.Tables.Count > 1 Then
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
                dsEncodedPayload.Tables(1).TableName = "DtData"
            Else
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
            End If
            UpdatePrimaryPAN = dsEncodedPayload

        Catch ex As Exception
            ' The log line keeps PAN, user id and custom fund comma-separated, for tracing which
            ' request failed.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "UpdatePrimaryPAN ", PAN & "," & Userid & "," & customfund)
            UpdatePrimaryPAN = GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

#End Region

#Region "Get purchase confirmation data"

    ''' <summary>
    ''' Fetches the stored transaction for a type and reference number so it can be shown for
    ''' confirmation before payment.
    ''' </summary>
    Public Function Getpurchaseconfirmationdata(ByVal Trtype As String, ByVal Refno As String,
    ByVal modulename As String) As DataSet
        Try
            Dim objEncodingVal As EncodingDecoding
            Dim dsEncodedPayload As System.Data.DataSet

            objEncodingVal = New EncodingDecoding
            dsEncodedPayload = New System.Data.DataSet
            Dim cmd = New SqlCommand
            Dim encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString

            Dim con = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            Dim adp As SqlDataAdapter
            ' The "WEBILE" module gets its own procedure variant; the check upper-cases
            ' modulename, so any casing matches, and a Nothing modulename throws into the Catch
            ' block.
            If modulename.ToUpper() = "WEBILE" Then
                adp = New SqlDataAdapter("Ktrack_Txndata_v17_webile", con)
            Else
                adp = New SqlDataAdapter("Ktrack_Txndata_v17", con)
            End If

            With adp.SelectCommand
                .CommandType = CommandType.StoredProcedure
                ' Only type and reference are sent here, while SaveDTR_WEB calls the same
                ' procedures with payment details as well.
                .Parameters.Add("@i_trtype", SqlDbType.VarChar, 20).Value = Trtype
                .Parameters.Add("@i_refno", SqlDbType.VarChar, 20).Value = Refno
                .CommandTimeout = 1000
            End With
            adp.Fill(dsEncodedPayload)
            If dsEncodedPayload.Tables.Count > 1 Then
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
                dsEncodedPayload.Tables(1).TableName = "DtData"
            Else
                dsEncodedPayload.Tables(0).TableName = "Dtinformation"
            End If
            Getpurchaseconfirmationdata = dsEncodedPayload

        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "Getpurchaseconfirmationdata ", Trtype & "," & Refno)
            Getpurchaseconfirmationdata = GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Runs the same transaction procedure as Getpurchaseconfirmationdata, this time with payment
    ''' type, bank, UPI order id and mandate UMRN. When that returns more than one table it passes
    ''' the result on to btnConfirmpayfn.
    ''' </summary>
    Public Function SaveDTR_WEB(ByVal Trtype As String, ByVal Refno As String,
      ByVal fund As String, ByVal PaymentType As String, ByVal Bankid As String, ByVal OrderId As String, Optional ByVal Os As String = "", Optional ByVal customfund As String = "", Optional ByVal modulename As String = "", Optional ByVal umrn As String = "",
    Optional ByVal RTGS_NEFT_UTR_No As String = "", Optional ByVal RTGS_NEFT_Amount As String = "", Optional ByVal RTGS_NEFT_Date As String = "",
      Optional ByVal RTGS_NEFT_Bank_name_scheme As String = "", Optional ByVal RTGS_NEFT_Investor_account_no As String = "",
      Optional ByVal RTGS_NEFT_Investor_bank_IFSC As String = "", Optional ByVal RTGS_NEFT_Bank_Name As String = "") As DataSet
        ' Within this method PaymentType refers to the parameter, not to the class field of the
        ' same name.
        Try
            Dim objEncodingVal As EncodingDecoding
            Dim dsEncodedPayload As System.Data.DataSet

            objEncodingVal = New EncodingDecoding
            dsEncodedPayload = New System.Data.DataSet
            Dim cmd = New SqlCommand
            Dim encodedConnection = ConfigurationManager.AppSettings("KBOLT").ToString

            Dim con = New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
            ' Because modulename defaults to "", callers that leave it out get the non-WEBILE
            ' procedure.
            Dim adp As SqlDataAdapter
            '--to restrict txn for debit bank list
            If modulename.ToUpper() = "WEBILE" Then
                adp = New SqlDataAdapter("Ktrack_Txndata_v17_webile", con)
            Else
                adp = New SqlDataAdapter("Ktrack_Txndata_v17", con)
            End If

            With adp.SelectCommand
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@i_trtype", SqlDbType.VarChar, 20).Value = Trtype
                .Parameters.Add("@i_refno", SqlDbType.VarChar, 20).Value = Refno
                ' Optional arguments left out are sent as empty strings, not as database nulls, so
                ' the procedure sees "" for a missing UMRN or order id.
                .Parameters.Add("@Paymenttype", SqlDbType.VarChar, 30).Value = PaymentType
                .Parameters.Add("@BANKID", SqlDbType.VarChar, 200).Value = Bankid
                .Parameters.Add("@upi_orderid", SqlDbType.VarChar, 200).Value = OrderId
                .Parameters.Add("@umrn", SqlDbType.VarChar, 100).Value = umrn
                .CommandTimeout = 1000
            End With
            adp.Fill(dsEncodedPayload)
            ' Confirmation goes ahead only when the procedure returns more than one table.
            ' Otherwise the raw DataSet is returned with its tables unnamed, unlike the other
            ' functions here.
            If dsEncodedPayload.Tables.Count > 1 Then
                ' The DataSet that btnConfirmpayfn returns replaces the procedure result, so the
                ' caller sees the confirmation outcome and not the transaction rows.
                dsEncodedPayload = btnConfirmpayfn(fund, Trtype, Refno, dsEncodedPayload, Os, customfund, RTGS_NEFT_UTR_No, RTGS_NEFT_Amount, RTGS_NEFT_Date, RTGS_NEFT_Bank_name_scheme, RTGS_NEFT_Investor_account_no, RTGS_NEFT_Investor_bank_IFSC, RTGS_NEFT_Bank_Name)
            End If
            SaveDTR_WEB = dsEncodedPayload

        Catch ex As Exception
            ' The log and error message match those of Getpurchaseconfirmationdata, so a failure
            ' here is recorded under that name with only type and reference.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString, "Getpurchaseconfirmationdata ", Trtype & "," & Refno)
            SaveDTR_WEB = GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try

    End Function

#End Region

End Class
