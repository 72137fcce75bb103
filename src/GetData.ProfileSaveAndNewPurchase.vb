' Runs one stored procedure per public function through a SqlDataAdapter and returns the filled
' DataSet, renaming the first result set "Dtinformation" and, if present, the second "DtData" for
' callers. Each call builds its own connection from an appSettings value passed through
' TamperProofStringDecode with "KBCONSTR". Most calls read the "KBOLT" entry, the OTP and branch
' calls read a web entry, and the KYC folio and transaction-status calls look up an entry keyed by
' a fund code. CreateFolio_newpurchase is the only chained path: it first calls KTRK_GetNewpurdata
' to learn the fund code that selects the KYC database. No state is shared between calls, and
' every failure is logged through WriteLog and turned into the GetErrorcode(100, ...) DataSet, so
' callers receive a DataSet rather than an exception.
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System
Imports System.Web
Imports System.Web.HttpContext
Imports System.Configuration
Imports System.Security
Imports System.Security.Cryptography
Imports System.Random
Imports System.Xml.XPath
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Media
Imports System.Math
Imports System.Drawing.Color
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Partial Public Class GetData

#Region "UAT"

    ''' <summary>
    ''' Saves a PAN's bank details through ktrack_BankDetails_save_V17, passing all ten inputs as
    ''' VarChar parameters; the procedure's own result sets are what the caller sees, so success or
    ''' rejection is read from Dtinformation.
    ''' </summary>
    Public Function ProfileBankSave(ByVal Pan As String, ByVal IFSC As String, ByVal MICR As String, ByVal BankName As String, ByVal BankAcNo As String, ByVal Branchname As String, ByVal Accounttype As String, ByVal BankAdd As String, ByVal Slno As String, ByVal customfund As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim strDec As String = ""
            strEnc = ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The decoded text is used directly as the connection string; no connection is opened
            ' here, because SqlDataAdapter.Fill opens a closed connection itself and closes it
            ' again when done.
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))

            Da = New SqlDataAdapter("ktrack_BankDetails_save_V17", con)
            ' Because each parameter has an explicit size, SqlClient sends at most that many
            ' characters, so a PAN of 12 characters reaches the procedure as its first 10 and a
            ' bank name longer than 30 is cut to 30.
            Da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = Pan
            Da.SelectCommand.Parameters.Add("@IFSCCode", SqlDbType.VarChar, 15).Value = IFSC
            Da.SelectCommand.Parameters.Add("@MICRCode", SqlDbType.VarChar, 15).Value = MICR
            Da.SelectCommand.Parameters.Add("@BankName", SqlDbType.VarChar, 30).Value = BankName
            Da.SelectCommand.Parameters.Add("@BankAcNo", SqlDbType.VarChar, 30).Value = BankAcNo
            Da.SelectCommand.Parameters.Add("@BranchName", SqlDbType.VarChar, 30).Value = Branchname
            Da.SelectCommand.Parameters.Add("@Accounttype", SqlDbType.VarChar, 30).Value = Accounttype
            Da.SelectCommand.Parameters.Add("@Bankadd", SqlDbType.VarChar, 100).Value = BankAdd
            Da.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 100).Value = Slno
            Da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ' The adapter is built with only the procedure name, so without StoredProcedure the
            ' name would be run as plain command text and the parameters would not bind by name.
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.CommandTimeout = 600
            ' Fill adds one DataTable per result set, named Table, Table1, Table2 and so on,
            ' before the renaming below.
            Da.Fill(ds)
            ' With three result sets the tables become Dtinformation, DtData and Table2; with one,
            ' only Dtinformation exists. If the procedure returns no result set, Tables(0) throws
            ' and the catch block returns the error DataSet.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If


            Return ds
        Catch ex As Exception
            ' The log detail joins seven inputs with no separator, so the address, serial number
            ' and custom fund are not recorded.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Reguser", Pan + IFSC + MICR + BankName + BankAcNo + Branchname + Accounttype)
            ' Code 100 with a generic message is the single error shape for every function here,
            ' so the underlying exception text appears only in the log.
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Saves income and FATCA declaration data for a PAN through
    ''' ktrack_income_fatca_details_save_V17, following the same connection, fill and table-naming
    ''' steps as ProfileBankSave.
    ''' </summary>
    Public Function ProfileFATCASave(ByVal PAN As String, ByVal AddType As String, ByVal PlaceOfBirth As String, ByVal CountryOfBirth As String, ByVal GrossIncome As String, ByVal NetWorth As String, ByVal NetWorthDate As String, ByVal Occupation As String, ByVal PEP As String, ByVal SourceOfWealth As String, ByVal TaxResidentCountry As String, ByVal TaxPayerIdentificationNumber As String, ByVal Identificationtype As String, ByVal customfund As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim strDec As String = ""
            strEnc = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))

            Da = New SqlDataAdapter("ktrack_income_fatca_details_save_V17", con)
            Da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = PAN
            Da.SelectCommand.Parameters.Add("@AddType", SqlDbType.VarChar, 50).Value = AddType
            Da.SelectCommand.Parameters.Add("@PlaceOfBirth", SqlDbType.VarChar, 50).Value = PlaceOfBirth
            Da.SelectCommand.Parameters.Add("@CountryOfBirth", SqlDbType.VarChar, 50).Value = CountryOfBirth
            Da.SelectCommand.Parameters.Add("@GrossIncome", SqlDbType.VarChar, 50).Value = GrossIncome
            Da.SelectCommand.Parameters.Add("@Networth", SqlDbType.VarChar, 30).Value = NetWorth
            ' NetWorthDate arrives as a string but is bound to a DateTime parameter, so the string
            ' must convert to a date when the command runs; a value that cannot be converted makes
            ' Fill throw and the catch returns the error DataSet.
            Da.SelectCommand.Parameters.Add("@NetworthDate", SqlDbType.DateTime).Value = NetWorthDate
            Da.SelectCommand.Parameters.Add("@Occupation", SqlDbType.VarChar, 25).Value = Occupation
            Da.SelectCommand.Parameters.Add("@PEP", SqlDbType.VarChar, 5).Value = PEP
            Da.SelectCommand.Parameters.Add("@SourceOfWealth", SqlDbType.VarChar, 50).Value = SourceOfWealth
            Da.SelectCommand.Parameters.Add("@TaxResidentCountry", SqlDbType.VarChar, 50).Value = TaxResidentCountry
            Da.SelectCommand.Parameters.Add("@TaxPayerIdentificationNumber", SqlDbType.VarChar, 50).Value = TaxPayerIdentificationNumber
            Da.SelectCommand.Parameters.Add("@Identificationtype", SqlDbType.VarChar, 50).Value = Identificationtype
            Da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If


            Return ds
        Catch ex As Exception
            ' Unlike the bank save, this log line includes every input except customfund,
            ' concatenated without separators.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "Reguser", PAN + AddType + PlaceOfBirth + CountryOfBirth + GrossIncome + NetWorth + NetWorthDate + Occupation + PEP + SourceOfWealth + TaxResidentCountry + TaxPayerIdentificationNumber + Identificationtype)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Looks up a profile by PAN within one fund using ktrack_new_FindPAN_Fund_V17; both values are
    ''' sent as VarChar 150, so long inputs are not shortened here.
    ''' </summary>
    Public Function GetProfdetByPAN_New(ByVal PANNO As String, fund As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim s As New EncodingDecoding
            Dim strDec As String = ""
            strEnc = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))

            Da = New SqlDataAdapter("ktrack_new_FindPAN_Fund_V17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 150).Value = PANNO
            Da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = fund
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The log detail puts PAN and fund on separate lines with labels, making this one
            ' easier to read than the concatenated details elsewhere.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetProfdetByPAN_New", "PAN:- " + PANNO + vbCrLf + "Fund:- " + fund)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Creates a folio or registration for a pending new purchase identified by id. The two admin
    ''' credential arguments are never passed to either procedure.
    ''' </summary>
    Public Function CreateFolio_newpurchase(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal trtype As String, ByVal id As String) As DataSet
        Dim Da As SqlDataAdapter
        Dim strEnc As String
        Dim con As SqlConnection
        Dim ds As DataSet
        Dim dsData As DataSet
        Dim cmd As SqlCommand
        Dim CustomFund As String

        Try
            ds = New DataSet
            ' KTRK_GetNewpurdata never throws; on failure it returns the error DataSet, which has
            ' no DtData table, so the check below simply skips the fund code.
            ds = KTRK_GetNewpurdata(id)
            If (ds.Tables.Contains("DtData") AndAlso ds.Tables("DtData").Rows.Count > 0) Then
                ' knr_fundcode from the first DtData row becomes the appSettings key for the KYC
                ' branch, so each fund code needs its own connection entry in configuration.
                CustomFund = ds.Tables("DtData").Rows(0)("knr_fundcode")
            End If

            Dim enc As New EncodingDecoding
            Dim strDec As String = ""
            dsData = New DataSet
            cmd = New SqlCommand
            ' The comparison is exact and case-sensitive: only "KYC" takes the per-fund KYC path;
            ' any other value, including "kyc", goes to the SIP registration procedure on the
            ' KBOLT database with trtype passed as @TranType.
            If trtype = "KYC" Then
                strEnc = ConfigurationManager.AppSettings(CustomFund).ToString()
                con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))
                ' The KYC procedure receives only the id; the transaction type is implied by
                ' choosing this procedure.
                Da = New SqlDataAdapter("KTrack_KYC_Folio_V17", con)
                Da.SelectCommand.CommandType = CommandType.StoredProcedure
                Da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 150).Value = id
            Else
                strEnc = ConfigurationManager.AppSettings("KBOLT").ToString()
                con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))
                Da = New SqlDataAdapter("KTrack_New_SIP_registration_save_V17", con)
                Da.SelectCommand.CommandType = CommandType.StoredProcedure
                Da.SelectCommand.Parameters.Add("@TranType", SqlDbType.VarChar, 150).Value = trtype
                Da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 150).Value = id
            End If
            ' Both branches share the longer 1000-second timeout set here, since the adapter
            ' object exists only after the If block picks a procedure.
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(dsData)
            ' Only the second-stage DataSet is returned; the purchase data read in the first stage
            ' is used for its fund code and then dropped.
            If dsData.Tables.Count > 1 Then
                dsData.Tables(0).TableName = "Dtinformation"
                dsData.Tables(1).TableName = "DtData"
            Else
                dsData.Tables(0).TableName = "Dtinformation"
            End If
            Return dsData
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "CreateFolio_newpurchase ", trtype + "," + id)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored new-purchase record for an id via KTrack_GetNewpurdata_17;
    ''' CreateFolio_newpurchase depends on its DtData table carrying a knr_fundcode column in the
    ''' first row.
    ''' </summary>
    Public Function KTRK_GetNewpurdata(id As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim s As New EncodingDecoding
            Dim strDec As String = ""
            strEnc = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))
            Da = New SqlDataAdapter("KTrack_GetNewpurdata_17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 150).Value = id
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' Failures here are logged under the label "GetInvDistFolio " with the id as detail,
            ' so log searches for this function's name will not find them.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetInvDistFolio ", id)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Records an OTP SMS request for a PAN-based transaction through
    ''' KTrack_Mob_InsertSMSLog_pan_V17 on the web database rather than KBOLT.
    ''' </summary>
    Public Function KTrack_GenerateOTP_PAN(ByVal Fund As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal TranNo As String, ByVal modulename As String, ByVal customfund As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim s As New EncodingDecoding
            Dim strDec As String = ""
            ' This reads the "MFDWEB" appSettings entry, so a deployment needs it alongside
            ' "KBOLT" for this call to succeed.
            strEnc = ConfigurationManager.AppSettings("MFDWEB").ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))

            Da = New SqlDataAdapter("KTrack_Mob_InsertSMSLog_pan_V17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Folio and IH number are fixed at "0" and the transaction type at "PN", because the
            ' OTP is tied to a PAN, not to an existing folio; the TranType argument is written
            ' only to the error log.
            Da.SelectCommand.Parameters.Add("@i_Folio", SqlDbType.VarChar, 150).Value = "0"
            Da.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar, 150).Value = Fund
            Da.SelectCommand.Parameters.Add("@i_TrNo", SqlDbType.VarChar, 150).Value = TranNo
            Da.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = "PN"
            Da.SelectCommand.Parameters.Add("@i_IHNo", SqlDbType.VarChar, 150).Value = "0"
            Da.SelectCommand.Parameters.Add("@i_MobileNo", SqlDbType.VarChar, 150).Value = MobileNo
            Da.SelectCommand.Parameters.Add("@i_OtpNo", SqlDbType.VarChar, 150).Value = OtpPin
            Da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = customfund
            ' Only module name DORVIMEX with a non-empty custom fund, or an empty module name, adds
            ' @i_Msg; any other combination sends the procedure no message text at all.
            If modulename.ToUpper = "DORVIMEX" And customfund <> "" Then
                ' In a culture whose date and time separators are "/" and ":", a 6-digit OTP gives
                ' 47 + 6 + 4 + 19 + 2 = 78 characters, and 87 with the 11-character suffix below,
                ' both within the 150 size; "/" and ":" in the format are replaced by the current
                ' culture's separators.
                Da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " at " & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " ."
            ElseIf modulename.ToUpper = "" Then
                ' This variant ends in " - NorvaNix" instead of " .", so a 6-digit OTP gives 86
                ' characters.
                Da.SelectCommand.Parameters.Add("@i_Msg", SqlDbType.VarChar, 150).Value = "Dear Investor, Your One Time Password (OTP) is " & OtpPin & " at " & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " - NorvaNix"
            End If
            Da.SelectCommand.CommandTimeout = 1000
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "KTrack_GenerateOTP ", Fund & "," & MobileNo & "," & TranType)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Fetches SIP registration master data for an option, fund and asset/scheme type through
    ''' ktrack_SIP_registration_masters_V17, then marks the result as carrying encoded data.
    ''' </summary>
    Public Function GetMasterData_SIPmaster(ByVal Opt As String, ByVal Fund As String, ByVal Astscheme As String, ByVal Customfund As String, ByVal Requid As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim s As New EncodingDecoding
            Dim strDec As String = ""
            strEnc = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))
            Da = New SqlDataAdapter("ktrack_SIP_registration_masters_V17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@option", SqlDbType.VarChar, 150).Value = Opt
            Da.SelectCommand.Parameters.Add("@FUND", SqlDbType.VarChar, 150).Value = Fund
            Da.SelectCommand.Parameters.Add("@Asset_Scheme_Type", SqlDbType.VarChar, 150).Value = Astscheme
            Da.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = Customfund
            ' @uid has no size given, so SqlClient sizes it from the value and the request id is
            ' sent whole, unlike the capped parameters above.
            Da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar).Value = Requid
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' EncryptionFlag is added only when a DtData table exists; a single-table result
                ' carries no flag column, so callers must check the column exists before reading
                ' it.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ' Setting the flag needs at least one Dtinformation row; an empty first result set
                ' makes Rows(0) throw and the catch returns the error DataSet.
                ds.Tables(0).Rows(0)("EncryptionFlag") = "Y"

                ds.Tables(1).TableName = "DtData"
                ' Only Login_MailID in the first DtData row is encoded; any further rows keep
                ' their plain values. An empty DtData is returned as is.
                If ds.Tables(1).Rows.Count > 0 Then
                    ds.Tables(1).Rows(0)("Login_MailID") = s.Encode(ds.Tables(1).Rows(0)("Login_MailID").ToString())
                End If
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetUserData_New", Opt + Fund)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns transaction status rows for a date, type, PAN and folio through
    ''' KTrack_TransactionsStatus_V14_V17, run against the database of the fund given.
    ''' </summary>
    Public Function GetTransactionDetails(ByVal iTranDate As String, ByVal iFund As String, ByVal iTransactionType As String, ByVal iFolio As String, ByVal iPan As String) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim s As New EncodingDecoding
            Dim strDec As String = ""
            ' iFund is used directly as the appSettings key; a fund with no entry yields Nothing,
            ' ToString throws, and the caller gets the error DataSet instead of an empty result.
            strEnc = ConfigurationManager.AppSettings(iFund).ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))

            Da = New SqlDataAdapter("KTrack_TransactionsStatus_V14_V17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@i_Tran_Date", SqlDbType.VarChar, 150).Value = iTranDate
            Da.SelectCommand.Parameters.Add("@i_TrType", SqlDbType.VarChar, 150).Value = iTransactionType
            Da.SelectCommand.Parameters.Add("@i_PAN", SqlDbType.VarChar, 150).Value = iPan
            Da.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar, 150).Value = iFolio
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetTransactionDetails", iTransactionType + iPan + iFolio)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Lists branches for a city through branchlist_city_V17, also sending a latitude and
    ''' longitude.
    ''' </summary>
    Public Function GetBranchAddress(ByVal iCity As String, ByVal latde As Decimal, longtde As Decimal) As DataSet
        Try
            Dim Da As SqlDataAdapter
            Dim strEnc As String
            Dim con As SqlConnection
            Dim ds As New DataSet
            Dim cmd As New SqlCommand
            Dim s As New EncodingDecoding
            Dim strDec As String = ""
            strEnc = ConfigurationManager.AppSettings("mfdweb").ToString()
            con = New SqlConnection(TamperProofStringDecode(strEnc, "KBCONSTR"))

            Da = New SqlDataAdapter("branchlist_city_V17", con)
            Da.SelectCommand.CommandType = CommandType.StoredProcedure
            Da.SelectCommand.Parameters.Add("@city", SqlDbType.VarChar, 150).Value = iCity
            ' The Decimal coordinates are bound to Float parameters, so SqlClient converts them to
            ' double; the size given for @long is ignored for a fixed-size type.
            Da.SelectCommand.Parameters.Add("@lat", SqlDbType.Float).Value = latde
            Da.SelectCommand.Parameters.Add("@long", SqlDbType.Float, 150).Value = longtde
            Da.SelectCommand.CommandTimeout = 600
            Da.Fill(ds)
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ' The flag is "N" here because no DtData field is encoded, unlike the SIP master
                ' call, which encodes Login_MailID and sets "Y"; as there, an empty Dtinformation
                ' makes Rows(0) throw into the catch.
                ds.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ds.Tables(1).TableName = "DtData"

            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If


            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetBranchAddress", iCity)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

#End Region

End Class
