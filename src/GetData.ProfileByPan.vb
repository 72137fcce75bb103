' Wraps a set of stored procedures behind methods that each return a DataSet. They cover reads of
' an investor's transactions, folios and profile sections keyed by PAN, saves of personal, bank
' and tax details, and a folio de-association. Every method follows one path: read an encoded
' connection string from app settings, decode it with TamperProofStringDecode, bind typed VarChar
' parameters to a stored-procedure adapter, and Fill a fresh DataSet. No state is shared between
' calls, and the calls need no particular order. Failures never propagate: each is logged and
' replaced by the DataSet from GetErrorcode with code 100, so callers must inspect the result's
' contents to tell success from error.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Web.Script.Serialization
Imports System.Web.UI.WebControls
Imports System.IO.StringWriter
Imports System.Web.UI.HtmlTextWriter
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Configuration
Imports System.EnterpriseServices.CompensatingResourceManager
Imports System.Security.Cryptography

Partial Public Class GetData

    ''' <summary>
    ''' Returns transaction rows for one investor, choosing the database by fund rather than from a
    ''' fixed setting. The result holds whatever result sets the procedure emits, under default
    ''' table names, or the error DataSet on any failure.
    ''' </summary>
    Public Function GetTxndataByFund(ByVal Reqno As String, ByVal fund As String, ByVal uid As String, ByVal InvPAN As String, ByVal InvdstFlag As String, ByVal AcNo As String) As DataSet
        Try
            ' In Visual Basic, comparing a string with = Nothing matches both Nothing and "", so
            ' the two tests agree. Either way the procedure receives "0" as the account number
            ' instead of an empty or missing value.
            If AcNo = Nothing Or AcNo = "" Then
                AcNo = "0"
            End If
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            ' The trimmed fund is the app-settings key, so each fund can map to its own database.
            ' An unknown key yields Nothing, whose ToString throws, and the Catch below turns that
            ' into the error DataSet. The @fund parameter below still gets the untrimmed value.
            Dim constr As String = ConfigurationManager.AppSettings(Trim(fund)).ToString()
            ' The stored setting is encoded, so it must pass through TamperProofStringDecode, with
            ' the same second argument every method here uses, before SqlConnection can parse it.
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("Ktrack_TrxnData_V17", con)
            ' With StoredProcedure as the command type, the adapter's command text is a procedure
            ' name and the parameters below bind by name rather than being spliced into SQL text.
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The VarChar sizes cap what is sent to the server. A longer input string is cut to
            ' the size, so a 20-character PAN arrives as its first 15 characters.
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 100).Value = uid
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            da.SelectCommand.Parameters.Add("@invpan", SqlDbType.VarChar, 15).Value = InvPAN
            da.SelectCommand.Parameters.Add("@i_invdstflg", SqlDbType.VarChar, 5).Value = InvdstFlag
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 28).Value = AcNo
            ' CommandTimeout is in seconds, so a slow procedure may run for just under 17 minutes
            ' before SqlClient throws and the Catch path runs.
            da.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection itself and closes it when done, so no explicit Open
            ' is needed. Each result set becomes a table named Table, Table1 and so on.
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            ' The log reason lists the identifying inputs so the failure can be traced by request
            ' number.
            Dim reason As String = "@uid=" & uid & ",@fund=" & fund & ",@invpan=" & InvPAN
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString(), "Ktrack_TrxnData_V17 ", reason)
            ' The message embeds Reqno, so the caller can quote a reference that matches the log
            ' entry written just above.
            Return GetErrorcode(100, "Error Code " & Reqno & " : Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Unlinks a folio from a fund and returns the procedure's result sets, or the error DataSet on
    ''' failure.
    ''' </summary>
    Public Function Fun_DeAssociateFolio(fund As String, folio As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            ' Unlike GetTxndataByFund, the settings key here is fixed, so the fund argument
            ' reaches the procedure only as a parameter and never chooses the database.
            Dim constr As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_DeAssociateFolio_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' The folio goes into @acno with room for 300 characters, far wider than the 28
            ' allowed for the account number in the transaction lookup.
            da.SelectCommand.Parameters.Add("@acno", SqlDbType.VarChar, 300).Value = folio
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 50).Value = fund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            ' WriteLog, unlike WriteLog_WithRef, records no request number, so this failure can
            ' only be matched by its time and the fund and folio text.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "Fun_DeAssociateFolio ", fund & "," & folio)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Fetches the personal section of a profile for a PAN. GetBankdetByPAN, GetNomineedetByPAN and
    ''' GetFATCAdetByPAN repeat this method, differing only in the procedure they call and the name
    ''' they log under.
    ''' </summary>
    Public Function GetPersonaldetByPAN(ByVal fund As String, ByVal PAN As String, ByVal customfund As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_get_personaldetailsbypan_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAN
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 15).Value = fund
            ' customfund is passed alongside fund and is capped at 10 characters, while fund may
            ' be 15.
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "GetPersonaldetByPAN", fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Same flow as GetPersonaldetByPAN, returning the bank section for the PAN.
    ''' </summary>
    Public Function GetBankdetByPAN(ByVal fund As String, ByVal PAN As String, ByVal customfund As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_get_bankdetailsbypan_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAN
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 15).Value = fund
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "GetBankdetByPAN", fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Same flow as GetPersonaldetByPAN, returning the nominee section for the PAN.
    ''' </summary>
    Public Function GetNomineedetByPAN(ByVal fund As String, ByVal PAN As String, ByVal customfund As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_get_nomdetailsbypan_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAN
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 15).Value = fund
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "GetNomineedetByPAN", fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Same flow as GetPersonaldetByPAN, returning income and FATCA details for the PAN.
    ''' </summary>
    Public Function GetFATCAdetByPAN(ByVal fund As String, ByVal PAN As String, ByVal customfund As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_get_incomefatca_detailsbypan_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@PAN", SqlDbType.VarChar, 15).Value = PAN
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 15).Value = fund
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "GetFATCAdetByPAN", fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Lists the folios held under a PAN and gives the result tables fixed names, so callers can
    ''' look them up by name instead of by position.
    ''' </summary>
    Public Function GetFoliosByPan(ByVal ReqNo As String, ByVal fund As String, ByVal pan As String, ByVal customfund As String, ByVal modulename As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            ' Folios come from the same fixed setting used by Fun_DeAssociateFolio, not the one
            ' the profile lookups use.
            Dim constr As String = ConfigurationManager.AppSettings("KARVYMFS").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_getfoliosbyPAN", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' @pan is limited to 10 characters here, against 15 in the profile lookups, so a
            ' longer value is cut to its first 10.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            ' With two or more result sets, only the first two are renamed, and a third keeps its
            ' default name, Table2. With one set, only the first is renamed. If the procedure
            ' returns no result set, Tables(0) throws and the Catch returns the error DataSet.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If
            Return ds
        Catch ex As Exception
            ' The reason is built in query-string form, for example Pan=X&Fund=Y&CustomFund=Z,
            ' unlike the comma lists the other methods log.
            Dim reason As String = "Pan=" & pan & "&Fund=" & fund & "&CustomFund=" & customfund
            WriteLog_WithRef(ReqNo, ex.Message, ex.Source, Date.Now.ToString(), "ktrack_getfoliosbyPAN", reason)
            ' ReqNo is placed directly before the message with no separator, so a request number
            ' "R1" produces "R1Error occured while processing the Request".
            Return GetErrorcode(100, ReqNo & "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Saves the personal section of a profile. It returns any result sets the procedure produces,
    ''' or the error DataSet on failure.
    ''' </summary>
    Public Function ProfilePesonalDataSave(ByVal pan As String, ByVal fund As String, ByVal aadharno As String, ByVal invname As String, ByVal dob As String, ByVal Gender As String, ByVal place As String, ByVal country As String, ByVal occupation As String, ByVal kpptokenno As String, UserId As String, customfund As String, Ri_flg As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            ' Although this is a save, it runs through the adapter's SelectCommand and Fill, so
            ' any rows the procedure selects come back to the caller. A procedure that selects
            ' nothing yields an empty DataSet.
            da = New SqlDataAdapter("ktrack_profile_personaldetails_save_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = pan
            da.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 10).Value = fund
            da.SelectCommand.Parameters.Add("@aadharno", SqlDbType.VarChar, 20).Value = aadharno
            da.SelectCommand.Parameters.Add("@invname", SqlDbType.VarChar, 50).Value = invname
            ' dob travels as text of up to 40 characters. No date parsing happens here, so its
            ' format is whatever the caller supplies.
            da.SelectCommand.Parameters.Add("@dob", SqlDbType.VarChar, 40).Value = dob
            da.SelectCommand.Parameters.Add("@Gender", SqlDbType.VarChar, 10).Value = Gender
            da.SelectCommand.Parameters.Add("@place", SqlDbType.VarChar, 50).Value = place
            da.SelectCommand.Parameters.Add("@country", SqlDbType.VarChar, 100).Value = country
            da.SelectCommand.Parameters.Add("@occupation", SqlDbType.VarChar, 100).Value = occupation
            ' The token value can be up to 2000 characters, far wider than any other field in this
            ' call.
            da.SelectCommand.Parameters.Add("@kpp_tokenno", SqlDbType.VarChar, 2000).Value = kpptokenno
            da.SelectCommand.Parameters.Add("@uid", SqlDbType.VarChar, 60).Value = UserId
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@ri_flg", SqlDbType.VarChar, 10).Value = Ri_flg
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            ' The log line carries the saved personal values as a comma list in parameter order.
            ' It omits the token, user id, custom fund and resident flag.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "ktrack_profile_personaldetails_save", pan & "," & fund & "," & aadharno & "," & invname & "," & dob & "," & Gender & "," & place & "," & country & "," & occupation)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Saves bank details for a PAN, together with the cheque data and a penny-drop status.
    ''' </summary>
    Public Function ProfileBankDataSave(ByVal Fund As String, ByVal PAN As String, ByVal IFSC As String, ByVal MICR As String, ByVal BankName As String, ByVal BankACNo As String, ByVal BranchName As String, ByVal Accounttype As String, ByVal bankadd As String, ByVal SLNO As String, customfund As String, cheque As String, pennydropstatus As String, chequepath As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_BankDetails_save_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 10).Value = PAN
            da.SelectCommand.Parameters.Add("@IFSCCode", SqlDbType.VarChar, 15).Value = IFSC
            da.SelectCommand.Parameters.Add("@MICRCode", SqlDbType.VarChar, 15).Value = MICR
            da.SelectCommand.Parameters.Add("@BankName", SqlDbType.VarChar, 30).Value = BankName
            da.SelectCommand.Parameters.Add("@BranchName", SqlDbType.VarChar, 30).Value = BranchName
            da.SelectCommand.Parameters.Add("@BankAcNo", SqlDbType.VarChar, 30).Value = BankACNo
            da.SelectCommand.Parameters.Add("@Accounttype", SqlDbType.VarChar, 30).Value = Accounttype
            da.SelectCommand.Parameters.Add("@Bankadd", SqlDbType.VarChar, 300).Value = bankadd
            da.SelectCommand.Parameters.Add("@slno", SqlDbType.VarChar, 10).Value = SLNO
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            ' No size is given for @cheque, so SqlClient infers the size from the value's length
            ' and nothing is cut here.
            da.SelectCommand.Parameters.Add("@cheque", SqlDbType.VarChar).Value = cheque
            ' Only one character fits, for example "Y". A longer status such as "YES" reaches the
            ' procedure as "Y".
            da.SelectCommand.Parameters.Add("@pennydropstatus", SqlDbType.VarChar, 1).Value = pennydropstatus
            da.SelectCommand.Parameters.Add("@chequepath", SqlDbType.VarChar, 150).Value = chequepath

            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            ' Only fund and PAN are logged, so the bank values cannot be recovered from the log.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "ktrack_BankDetails_save", Fund & "," & PAN)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Saves income, net-worth, tax-residency and address details for a PAN in one procedure call
    ''' with twenty parameters.
    ''' </summary>
    Public Function ProfileFATCADataSave(ByVal Fund As String, ByVal pan As String, ByVal GrossAnnIncome As String, ByVal SourceOfWealth As String, ByVal Networth As String, ByVal NetworthDate As String, ByVal PEP As String, ByVal TaxResidentofanyCountry As String, ByVal CountryofTaxResident As String, ByVal TaxPayerIdentificationNumber As String, ByVal Identificationtype As String, customfund As String, Nationality As String, CountryofBirth As String, CountryofTaxStatus As String, TaxId As String, City As String, PIN As String, State As String, Country As String, Address As String) As DataSet
        Try
            Dim objenc As New EncodingDecoding
            Dim ds As New DataSet
            Dim con As SqlConnection
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim query As String
            Dim constr As String = ConfigurationManager.AppSettings("KBOLT").ToString()
            con = New SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            da = New SqlDataAdapter("ktrack_income_fatca_details_save_V17", con)
            da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Like the profile lookups, PAN allows 15 characters here, wider than the 10 used by
            ' the personal and bank saves.
            da.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 15).Value = pan
            da.SelectCommand.Parameters.Add("@GrossAnnIncome", SqlDbType.VarChar, 50).Value = GrossAnnIncome
            da.SelectCommand.Parameters.Add("@SourceOfWealth", SqlDbType.VarChar, 50).Value = SourceOfWealth
            da.SelectCommand.Parameters.Add("@Networth", SqlDbType.VarChar, 50).Value = Networth
            da.SelectCommand.Parameters.Add("@NetworthDate", SqlDbType.VarChar, 50).Value = NetworthDate
            da.SelectCommand.Parameters.Add("@PEP", SqlDbType.VarChar, 50).Value = PEP
            da.SelectCommand.Parameters.Add("@TaxResidentofanyCountry", SqlDbType.VarChar, 50).Value = TaxResidentofanyCountry
            ' Country of tax residence allows only 25 characters, narrower than the 100 allowed
            ' for the other country fields.
            da.SelectCommand.Parameters.Add("@CountryofTaxResident", SqlDbType.VarChar, 25).Value = CountryofTaxResident
            da.SelectCommand.Parameters.Add("@TaxPayerIdentificationNumber", SqlDbType.VarChar, 50).Value = TaxPayerIdentificationNumber
            da.SelectCommand.Parameters.Add("@Identificationtype", SqlDbType.VarChar, 50).Value = Identificationtype
            da.SelectCommand.Parameters.Add("@customfund", SqlDbType.VarChar, 10).Value = customfund
            da.SelectCommand.Parameters.Add("@Nationality", SqlDbType.VarChar, 100).Value = Nationality
            da.SelectCommand.Parameters.Add("@CountryofBirth", SqlDbType.VarChar, 100).Value = CountryofBirth
            da.SelectCommand.Parameters.Add("@CountryofTaxStatus", SqlDbType.VarChar, 100).Value = CountryofTaxStatus
            da.SelectCommand.Parameters.Add("@TaxId", SqlDbType.VarChar, 100).Value = TaxId
            da.SelectCommand.Parameters.Add("@City", SqlDbType.VarChar, 100).Value = City
            da.SelectCommand.Parameters.Add("@PIN", SqlDbType.VarChar, 50).Value = PIN
            da.SelectCommand.Parameters.Add("@State", SqlDbType.VarChar, 100).Value = State
            da.SelectCommand.Parameters.Add("@Country", SqlDbType.VarChar, 100).Value = Country
            ' The address is the widest field in this call, at 1000 characters.
            da.SelectCommand.Parameters.Add("@Address", SqlDbType.VarChar, 1000).Value = Address
            da.SelectCommand.CommandTimeout = 1000
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            ' Every input except customfund is written to the log, in parameter order, as one
            ' comma-separated string.
            WriteLog(ex.Message, ex.Source, Date.Now.ToString(), "ktrack_income_fatca_details_save", Fund & "," & pan & "," & GrossAnnIncome & "," & SourceOfWealth & "," & Networth & "," & NetworthDate & "," & PEP & "," & TaxResidentofanyCountry & "," & CountryofTaxResident & "," & TaxPayerIdentificationNumber & "," & Identificationtype & "," & Nationality & "," & CountryofBirth & "," & CountryofTaxStatus & "," & TaxId & "," & City & "," & PIN & "," & State & "," & Country & "," & Address)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally
        End Try
    End Function

End Class
