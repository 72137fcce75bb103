' Wraps several stored procedures and fund statement services as GetData methods. Each method
' opens a connection from an encoded appSettings entry, makes its call or calls, and hands back
' the raw result. The purchase-registration, SIP end-date and password-reset methods each fill a
' DataSet from one stored procedure. Each names the first returned table "Dtinformation" and a
' second one, when present, "DtData", so callers can look tables up by name. The account-statement
' method runs two procedures on one connection, reserving a reference number and then recording
' the request under it, and passes that number to a per-fund statement service for the document
' bytes. Each method catches its own exceptions: the DataSet methods return GetErrorcode(100, ...)
' and the statement method returns Nothing.
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Text
Imports System.Security.Cryptography
Imports Newtonsoft.Json

Partial Public Class GetData
    ''' <summary>
    ''' Sends one new-purchase registration to ktrack_new_purchase_registration_V17 and returns its
    ''' result sets. Every input arrives as a string, and SqlClient converts each value to its
    ''' declared parameter type only when Fill executes. A dob or entdate that cannot be read as a
    ''' date therefore fails at Fill, and the caller gets the error DataSet instead.
    ''' </summary>
    Public Function savedata_Newpurchase_New11(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal i_id As String, ByVal i_tab As String, _
                                               ByVal i_pan As String, ByVal i_fund As String, ByVal i_name As String, ByVal i_dob As String, _
                                               ByVal i_gender As String, ByVal i_mobile As String, ByVal i_moh As String, ByVal i_incometype As String, _
                                               ByVal i_income As String, ByVal i_occupation As String, ByVal i_pep As String, ByVal i_anyinfo As String, _
                                               ByVal i_taxstatus As String, ByVal i_birthcountry As String, ByVal i_citizenship As String, ByVal i_nri As String, _
                                               ByVal i_ifsccode As String, ByVal i_micrcode As String, ByVal i_bankname As String, ByVal i_bankacno As String, _
                                               ByVal i_bankbranchname As String, ByVal i_accounttype As String, ByVal i_assettype As String, ByVal i_Schemetype As String, ByVal i_Scheme As String, _
                                               ByVal i_plan As String, ByVal i_minamount As String, ByVal i_brokercode As String, ByVal i_subbroker As String, _
                                               ByVal i_euinno As String, ByVal i_amount As String, ByVal i_paymode As String, _
                                               ByVal i_entdate As String, ByVal i_entby As String, ByVal i_OTP As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, _
                                               ByVal i_trtype As String, ByVal i_option As String, ByVal i_euindec As String, ByVal i_email As String, _
                                               ByVal i_Adharid As String, ByVal i_adharrefno As String) As DataSet
        Try

            Dim dtcm As SqlClient.SqlConnection
            Dim adpt As SqlClient.SqlDataAdapter = Nothing
            Dim ds As DataSet
            Dim objenc As New EncodingDecoding
            Dim constr As String
            ds = New DataSet
            Dim cmd As New SqlClient.SqlCommand
            ' The KBOLT entry is stored encoded and is decoded with the "KBCONSTR" key before use.
            ' If the entry is missing, AppSettings returns Nothing, ToString throws, and the catch
            ' returns the error result.
            constr = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            dtcm = New SqlClient.SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            ' The adapter receives an unopened connection, so Fill opens it for this one call and
            ' closes it again afterwards.
            adpt = New SqlClient.SqlDataAdapter("ktrack_new_purchase_registration_V17", dtcm)
            adpt.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Unless another size is given, each parameter is a VarChar of 150, so a longer value
            ' is truncated when sent rather than rejected.
            adpt.SelectCommand.Parameters.Add("@id", SqlDbType.VarChar, 150).Value = i_id
            adpt.SelectCommand.Parameters.Add("@tab", SqlDbType.VarChar, 150).Value = i_tab
            adpt.SelectCommand.Parameters.Add("@pan", SqlDbType.VarChar, 150).Value = i_pan
            adpt.SelectCommand.Parameters.Add("@fund", SqlDbType.VarChar, 150).Value = i_fund
            adpt.SelectCommand.Parameters.Add("@name", SqlDbType.VarChar, 150).Value = i_name
            ' @dob is declared DateTime but is given a string, which SqlClient converts at
            ' execution time.
            adpt.SelectCommand.Parameters.Add("@dob", SqlDbType.DateTime, 150).Value = i_dob
            adpt.SelectCommand.Parameters.Add("@gender", SqlDbType.VarChar, 150).Value = i_gender
            adpt.SelectCommand.Parameters.Add("@mobile", SqlDbType.VarChar, 150).Value = i_mobile
            adpt.SelectCommand.Parameters.Add("@moh", SqlDbType.VarChar, 150).Value = i_moh
            adpt.SelectCommand.Parameters.Add("@incometype", SqlDbType.VarChar, 150).Value = i_incometype
            adpt.SelectCommand.Parameters.Add("@income", SqlDbType.VarChar, 150).Value = i_income
            adpt.SelectCommand.Parameters.Add("@occupation", SqlDbType.VarChar, 150).Value = i_occupation
            adpt.SelectCommand.Parameters.Add("@pep", SqlDbType.VarChar, 150).Value = i_pep
            adpt.SelectCommand.Parameters.Add("@anyinfo", SqlDbType.VarChar, 150).Value = i_anyinfo
            adpt.SelectCommand.Parameters.Add("@taxstatus", SqlDbType.VarChar, 150).Value = i_taxstatus
            adpt.SelectCommand.Parameters.Add("@birthcountry", SqlDbType.VarChar, 150).Value = i_birthcountry
            adpt.SelectCommand.Parameters.Add("@citizenship", SqlDbType.VarChar, 150).Value = i_citizenship
            adpt.SelectCommand.Parameters.Add("@nri", SqlDbType.VarChar, 150).Value = i_nri
            adpt.SelectCommand.Parameters.Add("@ifsccode", SqlDbType.VarChar, 150).Value = i_ifsccode
            adpt.SelectCommand.Parameters.Add("@micrcode", SqlDbType.VarChar, 150).Value = i_micrcode
            adpt.SelectCommand.Parameters.Add("@bankname", SqlDbType.VarChar, 150).Value = i_bankname
            adpt.SelectCommand.Parameters.Add("@bankacno", SqlDbType.VarChar, 150).Value = i_bankacno
            adpt.SelectCommand.Parameters.Add("@bankbranchname", SqlDbType.VarChar, 150).Value = i_bankbranchname
            adpt.SelectCommand.Parameters.Add("@accounttype", SqlDbType.VarChar, 150).Value = i_accounttype
            adpt.SelectCommand.Parameters.Add("@assettype", SqlDbType.VarChar, 150).Value = i_assettype
            adpt.SelectCommand.Parameters.Add("@Schemetype", SqlDbType.VarChar, 150).Value = i_Schemetype
            adpt.SelectCommand.Parameters.Add("@Scheme", SqlDbType.VarChar, 150).Value = i_Scheme
            adpt.SelectCommand.Parameters.Add("@plan", SqlDbType.VarChar, 150).Value = i_plan
            adpt.SelectCommand.Parameters.Add("@minamount", SqlDbType.VarChar, 150).Value = i_minamount
            adpt.SelectCommand.Parameters.Add("@brokercode", SqlDbType.VarChar, 150).Value = i_brokercode
            adpt.SelectCommand.Parameters.Add("@subbroker", SqlDbType.VarChar, 150).Value = i_subbroker
            adpt.SelectCommand.Parameters.Add("@euinno", SqlDbType.VarChar, 150).Value = i_euinno
            adpt.SelectCommand.Parameters.Add("@amount", SqlDbType.VarChar, 150).Value = i_amount
            adpt.SelectCommand.Parameters.Add("@paymode", SqlDbType.VarChar, 150).Value = i_paymode
            adpt.SelectCommand.Parameters.Add("@OTP", SqlDbType.VarChar, 150).Value = i_OTP
            adpt.SelectCommand.Parameters.Add("@entdate", SqlDbType.DateTime, 150).Value = i_entdate
            adpt.SelectCommand.Parameters.Add("@entby", SqlDbType.VarChar, 150).Value = i_entby
            adpt.SelectCommand.Parameters.Add("@TranType", SqlDbType.VarChar, 150).Value = i_trtype
            adpt.SelectCommand.Parameters.Add("@Option", SqlDbType.VarChar, 150).Value = i_option
            adpt.SelectCommand.Parameters.Add("@euindeclaration", SqlDbType.VarChar, 150).Value = i_euindec
            ' These three parameters have tighter caps than the rest: @email at 80 characters, and
            ' @Aadhar and @i_Adharrefno at 50 each.
            adpt.SelectCommand.Parameters.Add("@email", SqlDbType.VarChar, 80).Value = i_email
            adpt.SelectCommand.Parameters.Add("@Aadhar", SqlDbType.VarChar, 50).Value = i_Adharid
            adpt.SelectCommand.Parameters.Add("@i_Adharrefno", SqlDbType.VarChar, 50).Value = i_adharrefno

            ' This 1000-second timeout replaces the 30-second default; if the procedure runs
            ' longer, Fill throws and the caller receives the error DataSet.
            adpt.SelectCommand.CommandTimeout = 1000

            adpt.Fill(ds)

            ' The first table is always named "Dtinformation", a second one becomes "DtData", and
            ' any further tables keep their default names. If the procedure returns no result set,
            ' Tables(0) throws here and the catch replaces the answer with the error result.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds

        Catch ex As Exception
            ' The exception is logged together with the purchase inputs joined by commas, under
            ' the label "savedata_Newpurchase ". The caller gets only GetErrorcode(100, ...), so
            ' the exception text survives only in this log.
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "savedata_Newpurchase ", i_id & "," & i_tab & "," & i_pan & "," & i_fund & "," & i_name & "," & i_dob & "," & i_gender & "," & i_mobile & "," & i_moh & "," & i_incometype & "," & i_income & "," & i_occupation & "," & i_pep & "," & i_anyinfo & "," & i_taxstatus & "," & i_birthcountry & "," & i_citizenship & "," & i_nri & "," & i_ifsccode & "," & i_micrcode & "," & i_bankname & "," & i_bankacno & "," & i_entby & "," & i_bankbranchname & "," & i_accounttype & "," & i_assettype & "," & i_Scheme & "," & i_plan & "," & i_minamount & "," & i_brokercode & "," & i_subbroker & "," & i_euinno & "," & i_amount & "," & i_paymode & "," & i_entdate & "," & i_entdate & "," & o_ErrNo & "," & o_ErrMsg)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    'Get Calculate sip enddate request
    Public Function GetCalucateSIPEnddt(ByVal fund As String, ByVal frequency As String, ByVal startdate As String, ByVal installments As Integer, ByVal trtype As String, ByVal sch As String) As DataSet
        ' Calls ktrack_ISIP_EndDate_V17 with the fund, frequency, start value, installment count,
        ' transaction type and scheme, and returns its result sets. The tables are named the same
        ' way as in the purchase call.
        Try

            Dim dtcm As SqlClient.SqlConnection
            Dim adpt As SqlClient.SqlDataAdapter = Nothing
            Dim ds As DataSet
            Dim objenc As New EncodingDecoding
            Dim constr As String
            ds = New DataSet
            Dim cmd As New SqlClient.SqlCommand
            constr = ""
            ' This method uses the same KBOLT connection string and decoding as the purchase
            ' registration.
            constr = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            dtcm = New SqlClient.SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            adpt = New SqlClient.SqlDataAdapter("ktrack_ISIP_EndDate_V17", dtcm)
            adpt.SelectCommand.CommandType = CommandType.StoredProcedure
            adpt.SelectCommand.Parameters.Add("@fund ", SqlDbType.VarChar, 150).Value = fund
            adpt.SelectCommand.Parameters.Add("@Frequency", SqlDbType.VarChar, 150).Value = frequency
            ' @StartDate is bound as Int even though startdate is a string, so it must hold
            ' whole-number text. Any other text fails at Fill and returns the error DataSet.
            adpt.SelectCommand.Parameters.Add("@StartDate", SqlDbType.Int, 150).Value = startdate
            adpt.SelectCommand.Parameters.Add("@Installments", SqlDbType.Int, 150).Value = installments
            ' @trtype is capped at 15 characters and @sch at 10; longer values are truncated when
            ' sent.
            adpt.SelectCommand.Parameters.Add("@trtype", SqlDbType.VarChar, 15).Value = trtype
            adpt.SelectCommand.Parameters.Add("@sch", SqlDbType.VarChar, 10).Value = sch
            adpt.SelectCommand.CommandTimeout = 600
            adpt.Fill(ds)

            ' Uses the same naming rule as the purchase call. Zero result sets make Tables(0)
            ' throw, and the catch turns that into the error result.
            If ds.Tables.Count > 1 Then
                ds.Tables(0).TableName = "Dtinformation"
                ds.Tables(1).TableName = "DtData"
            Else
                ds.Tables(0).TableName = "Dtinformation"
            End If

            Return ds
        Catch ex As Exception
            ' The log labels are concatenated without separators; for example, fund "F1" with
            ' frequency "M" logs as "Fund:- F1Frequency:-M...".
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "GetCalucateSIPEnddt", "Fund:- " & fund & "Frequency:-" & frequency & "StartDate:-" & startdate & "Installments:-" & installments & "Sch:-" & sch)
            Return GetErrorcode(100, "Error occured while processing the Request")
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Builds one account statement: gets a reference number, logs the request under it, then asks
    ''' the fund's statement service for the document bytes. Result is whatever that service
    ''' returns, or Nothing when a step fails.
    ''' </summary>
    Public Function getAccountstatement_Byacno(ByVal Fund As String, ByVal i_acno As String, ByVal i_scheme As String, ByVal i_plan As String, ByVal i_option As String, ByVal i_userid As String, ByVal i_frmDt As String, ByVal i_toDt As String, ByVal i_remarks As String, ByVal i_Detail As String, ByVal i_Refno As String, ByVal i_RequestedBy As String, ByVal I_IdProof As String, ByVal i_idproofSubmitted As String, ByVal i_Source As String, ByVal i_MacId As String, ByVal i_MacIp As String, ByVal i_branch As String, ByVal i_language As String, ByVal i_soatype As String) As [Byte]()
        Try
            Dim soadtl As [Byte]()
            Dim Downloadsoa As Boolean

            Dim datating As [Boolean] = True
            Dim dtcm1 As SqlClient.SqlConnection
            Dim adpt1 As SqlClient.SqlDataAdapter
            Dim adpt2 As SqlClient.SqlDataAdapter
            Dim ds1 As DataSet
            Dim ds2 As DataSet
            Dim Result As Byte() = Nothing
            Dim refno1 As Integer = 0
            Dim objenc As New EncodingDecoding
            Dim opt As Int32
            Dim datatypeopt As Boolean = True
            Dim constr As String

            ds1 = New DataSet
            ds2 = New DataSet
            Dim cmd As New SqlClient.SqlCommand
            ' The connection string is read from the appSettings entry keyed by the trimmed Fund
            ' code, so each fund code needs its own encoded entry. An unknown code throws here and
            ' the method returns Nothing. All three calls below share this one connection.
            constr = System.Configuration.ConfigurationManager.AppSettings(Trim(Fund)).ToString()
            dtcm1 = New SqlClient.SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))

            adpt2 = New SqlClient.SqlDataAdapter("AcstRefnoGeneration_V17", dtcm1)
            adpt2.SelectCommand.CommandType = CommandType.StoredProcedure
            ' @RefNo is sent as 0; the new number is read from the RefNo column of the first
            ' returned row, not from the parameter.
            adpt2.SelectCommand.Parameters.Add("@RefNo", SqlDbType.Float).Value = 0
            adpt2.SelectCommand.CommandTimeout = 1000
            adpt2.Fill(ds2)
            ' And evaluates both operands, so with no returned table the Tables(0) lookup still
            ' runs, throws, and ends in the catch. With a table but no rows, refno1 stays 0 and
            ' that 0 goes to both the insert and the statement service. Convert.ToInt32 parses the
            ' text, so a fractional or out-of-range RefNo throws.
            If ds2.Tables.Count > 0 And ds2.Tables(0).Rows.Count > 0 Then
                refno1 = Convert.ToInt32(ds2.Tables(0).Rows(0)("RefNo").ToString())
            End If

            Dim fromdt As String = ""
            Dim sstr As String = ""
            adpt1 = New SqlClient.SqlDataAdapter("KTRACK_InsertAcst_V17", dtcm1)
            adpt1.SelectCommand.CommandType = CommandType.StoredProcedure
            adpt1.SelectCommand.CommandTimeout = 1000
            ' Swaps the first two slash-separated parts before the value is bound to a DateTime
            ' parameter; for example, "a/b/c" becomes "b/a/c". This branch runs for any non-empty
            ' string. Such a string needs at least three parts, or the index throws and Nothing is
            ' returned, and any parts after the third are dropped.
            If i_frmDt <> "" And i_frmDt.Split("/").Length >= 0 Then
                sstr = i_frmDt.Split("/")(1) + "/"
                sstr = sstr + i_frmDt.Split("/")(0) + "/"
                sstr = sstr + i_frmDt.Split("/")(2)
                i_frmDt = sstr
            End If
            sstr = ""
            ' Applies the same swap to the to-date. An empty string skips the swap and reaches the
            ' DateTime parameter unchanged.
            If i_toDt <> "" And i_toDt.Split("/").Length >= 0 Then
                sstr = i_toDt.Split("/")(1) + "/"
                sstr = sstr + i_toDt.Split("/")(0) + "/"
                sstr = sstr + i_toDt.Split("/")(2)
                i_toDt = sstr
            End If
            ' Some values are fixed rather than taken from the inputs. The insert always records
            ' Detailed "N", source "Mobile App" and soatype "Normal SOA", whatever i_Detail,
            ' i_Source and i_soatype hold.
            adpt1.SelectCommand.Parameters.Add("@i_Fund", SqlDbType.VarChar).Value = Fund
            adpt1.SelectCommand.Parameters.Add("@i_Fromdt", SqlDbType.DateTime).Value = i_frmDt
            adpt1.SelectCommand.Parameters.Add("@i_Todt", SqlDbType.DateTime).Value = i_toDt
            adpt1.SelectCommand.Parameters.Add("@i_Remarks", SqlDbType.VarChar).Value = i_remarks
            adpt1.SelectCommand.Parameters.Add("@i_Detailed", SqlDbType.VarChar).Value = "N"
            ' The same refno1 is passed below to whichever statement service the fund selects.
            adpt1.SelectCommand.Parameters.Add("@i_Refno", SqlDbType.Float).Value = refno1
            adpt1.SelectCommand.Parameters.Add("@i_source", SqlDbType.VarChar).Value = "Mobile App"
            adpt1.SelectCommand.Parameters.Add("@i_macid", SqlDbType.VarChar).Value = i_MacId
            adpt1.SelectCommand.Parameters.Add("@i_macip", SqlDbType.VarChar).Value = i_MacIp
            adpt1.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar).Value = i_branch
            adpt1.SelectCommand.Parameters.Add("@i_language", SqlDbType.VarChar).Value = i_language
            adpt1.SelectCommand.Parameters.Add("@i_soatype", SqlDbType.VarChar).Value = "Normal SOA"
            adpt1.SelectCommand.Parameters.Add("@i_Acno", SqlDbType.VarChar).Value = i_acno
            adpt1.SelectCommand.Parameters.Add("@i_Sch", SqlDbType.VarChar).Value = i_scheme
            adpt1.SelectCommand.Parameters.Add("@i_Pln", SqlDbType.VarChar).Value = i_plan
            adpt1.SelectCommand.Parameters.Add("@i_Opt", SqlDbType.VarChar).Value = i_option
            ' If this insert throws, no statement is requested and the method returns Nothing.
            adpt1.Fill(ds1)

            Dim obaaccountstatement As New AcstWebReference.AccountStatementService
            Dim objaccountstatement1 As New WelraVex.Service
            Dim objaccountstatement11 As New WelraVex.Service
            Dim objUTIaccountstatement As New UTIWebReference.AccountStatementService
            Dim objaccountstatement4 As New SOAArabicservice.AccountStatementService
            Dim SOA As New AccountStatementService.AccountStatementService
            Dim objaccountstatement2 As New accountstatement222.AccountStatementService
            Dim objaccountstatement5 As New Solderelmfsoa.AccountStatementService

            ' Downloadsoa and datating are always True at this point. Branches that pass datating
            ' and branches that pass a literal True therefore send the same value.
            Downloadsoa = True
            ' The statement services receive only the swapped from-date, not the to-date.
            fromdt = i_frmDt

            ' Funds "128", "108" and "RMF" go to the accountstatement222 service with
            ' Prisavo.eCAS.CAMS.Document and a numeric option: 2 for "108" and 1 for the other
            ' two. Every other code, including unlisted ones, falls through to the Solderelmfsoa
            ' service with StatementFrom.KBOLT and LangType.English. The arguments in all those
            ' Solderelmfsoa branches are identical.
            If Fund = "128" Then
                Result = objaccountstatement2.Print_AccountStatement(Fund & "", refno1, fromdt, 1, i_userid & "", i_branch & "", "N", datating, False, Prisavo.eCAS.CAMS.Document, Downloadsoa, "", "", "")
            ElseIf (Fund = "103") Then

                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

            ElseIf (Fund = "122") Then

                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

            ElseIf (Fund = "166" Or Fund = "117" Or Fund = "118" Or Fund = "125" Or Fund = "129" Or Fund = "102" Or Fund = "120" Or Fund = "135" Or Fund = "129" Or Fund = "176" Or Fund = "178") Then
                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            ElseIf (Fund = "108") Then
                opt = 2
                Result = objaccountstatement2.Print_AccountStatement(Fund & "", refno1, fromdt, opt, i_userid & "", i_branch & "", "N", datating, False, Prisavo.eCAS.CAMS.Document, Downloadsoa, "", "", "")
            ElseIf (Fund = "127" Or Fund = "107" Or Fund = "101" Or Fund = "116" Or Fund = "123" Or Fund = "130") Then
                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", datating, False, Solderelmfsoa.LangType.English, False, "", "", "")

            ElseIf (Fund = "RMF") Then
                Result = objaccountstatement2.Print_AccountStatement(Fund & "", refno1, fromdt, 1, i_userid & "", i_branch & "", "N", datating, False, Prisavo.eCAS.CAMS.Document, Downloadsoa, "", "", "")

            ElseIf (Fund = "105" Or Fund = "109") Then
                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

            ElseIf (Fund = "104") Then
                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")

            ElseIf (Fund = "152") Then
                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", datating, False, Solderelmfsoa.LangType.English, False, "", "", "")

            Else
                Result = objaccountstatement5.Print_AccountStatement(Fund & "", refno1, fromdt, Solderelmfsoa.StatementFrom.KBOLT, i_userid & "", i_branch & "", "N", True, False, Solderelmfsoa.LangType.English, False, "", "", "")
            End If
            ' The byte array comes back exactly as the chosen service produced it, without any
            ' check here.
            Return Result
        Catch ex As Exception
            ' Failures are logged only against i_userid, and the caller gets Nothing, which it
            ' must treat as "no statement".
            WriteLog(ex.Message, ex.Source, DateTime.Now.ToString, "SaveProifilePic ", i_userid)
            Return Nothing
        Finally

        End Try
    End Function
    Public Function GetResetpassworddata(ByVal userid As String, ByVal newpassword As String, ByVal encoldpassword As String, ByVal i_ReqBy As String, ByVal CustomFund As String)
        Try
            Dim dtcm1 As SqlClient.SqlConnection
            Dim adpt1 As SqlClient.SqlDataAdapter
            Dim ds1 As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            Dim constr As String

            constr = System.Configuration.ConfigurationManager.AppSettings("KARVYMFS").ToString()
            dtcm1 = New SqlClient.SqlConnection(TamperProofStringDecode(constr, "KBCONSTR"))
            adpt1 = New SqlClient.SqlDataAdapter("ValneTia_getresetpasswordVer13_V17", dtcm1)
            adpt1.SelectCommand.Parameters.Add("@i_Userid", SqlDbType.VarChar, 150).Value = userid
            adpt1.SelectCommand.Parameters.Add("@i_newpassword", SqlDbType.VarChar, 150).Value = newpassword
            adpt1.SelectCommand.Parameters.Add("@i_oldpassword", SqlDbType.VarChar, 150).Value = encoldpassword
            adpt1.SelectCommand.Parameters.Add("@i_ReqBy", SqlDbType.VarChar, 150).Value = i_ReqBy
            ' @i_customfund is limited to 10 characters, so a longer value is truncated when sent.
            adpt1.SelectCommand.Parameters.Add("@i_customfund", SqlDbType.VarChar, 10).Value = CustomFund
            ' Setting CommandType after adding the parameters works, because it is only read when
            ' Fill executes.
            adpt1.SelectCommand.CommandType = CommandType.StoredProcedure
            adpt1.SelectCommand.CommandTimeout = 600
            adpt1.Fill(ds1)

            ' When two or more result sets return, an EncryptionFlag column is added to the first
            ' table and set to "N" on its first row only. That row must exist, or the assignment
            ' throws and the error result is returned. A single result set gets neither the flag
            ' nor a DtData table.
            If ds1.Tables.Count > 1 Then
                ds1.Tables(0).TableName = "Dtinformation"
                ds1.Tables(0).Columns.Add("EncryptionFlag", GetType(String))
                ds1.Tables(0).Rows(0)("EncryptionFlag") = "N"
                ds1.Tables(1).TableName = "DtData"
            Else
                ds1.Tables(0).TableName = "Dtinformation"
            End If

            Return ds1

        Catch ex As Exception

            ' This method writes no log; the exception is dropped and only GetErrorcode(100, ...)
            ' comes back.
            Return GetErrorcode(100, "Error occured while processing the Request")
        End Try
    End Function
End Class
