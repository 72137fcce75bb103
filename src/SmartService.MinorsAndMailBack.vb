' Exposes two groups of service calls. Five are device-checked calls that pass minor, PAN or
' account details to obj and return a JSON string. Six are data calls that each run one stored
' procedure and return the raw DataSet. Each JSON call runs the same sequence: build a request
' string, log it as REQ, validate it with Checkvalidadmin_imei, call obj on arguments passed
' through obj1.Decode, serialise the resulting DataSet via ToDictionary, then log the response as
' RES under the request's KMR_Slno. Those calls keep their working values in shared members such
' as methodname, responsestring, dsreq, encDataset and response rather than in locals, so each
' call overwrites them.
Imports System.Web.Services
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Linq
Imports Microsoft.Reporting.WebForms
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography.X509Certificates
Partial Public Class SmartService
    Implements ISmartService
#Region "member variables"
#End Region
    ''' <summary>
    ''' Once the request string is non-empty, this returns a serialised DataSet on every path. It
    ''' logs success (flag Y) only when validation reports Error_Code 500 with Error_Message Sucess,
    ''' fn_minordtls returns more than one table, and that result's first row has Error_Code 0.
    ''' Every other outcome logs the response with flag N and also writes it through WriteLog.
    ''' </summary>
    Public Function Minordata(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, pan As String, name As String, dob As String, foliocreatdt As String, gender As String, slno As String, Customfund As String) As String Implements ISmartService.Minordata
        ' The array is built before slno and gender are normalised below, so the logged request
        ' and the validation see the values exactly as received, Nothing included.
        Dim reqparams() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, pan, name, dob, foliocreatdt, gender, slno, Customfund}
        Dim reqparamnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,pan, name, dob, foliocreatdt, gender,slno, Customfund"
        ' In VB, comparing a String to Nothing with = also matches an empty string, so this maps
        ' Nothing to "" and leaves "" as it is. For example, a missing slno becomes "" and
        ' slno.Trim below yields "" instead of throwing.
        If slno = Nothing Then
            slno = ""
        End If
        If gender = Nothing Then
            gender = ""
        End If
        methodname = "Minordata"
        ' reqparamnames lists the parameters in the same order as reqparams, and both are handed
        ' together to Preparereqrespstring and later to Checkvalidadmin_imei.
        responsestring = Preparereqrespstring(methodname, reqparams, reqparamnames)
        ' The request is logged with type REQ before any validation. The KMR_Slno in the first row
        ' of the returned first table becomes the reference that every RES log entry below points
        ' back to.
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

        Dim connection As String = TamperProofStringDecode(pass, "KBCONSTR")
        ' An empty request string skips all processing, so the function reaches End Function and
        ' returns Nothing.
        If responsestring <> "" Then
            Dim dsvalid As DataSet = Checkvalidadmin_imei(reqparams, reqparamnames)
            ' Validation success is signalled by the exact string pair Error_Code 500 and
            ' Error_Message Sucess. Both are read from row 0 of table 0, so Checkvalidadmin_imei
            ' must return at least one table with at least one row.
            If (dsvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                ' Every field except the credentials and device details goes through obj1.Decode
                ' before reaching fn_minordtls; the credentials take part only in validation.
                encDataset = obj.fn_minordtls(obj1.Decode(pan.Trim()), obj1.Decode(name.Trim()), obj1.Decode(dob.Trim), obj1.Decode(foliocreatdt.Trim), obj1.Decode(gender.Trim), obj1.Decode(slno.Trim), obj1.Decode(Customfund))
                ' More than one table is the success shape. A single table is treated as an error
                ' result, serialised unchanged and logged with N.
                If encDataset.Tables.Count > 1 Then
                    ' Within a multi-table result, the first-row Error_Code decides the outcome.
                    ' For example, two tables with code 0 give flag Y and no WriteLog; two tables
                    ' with code 1 give flag N plus WriteLog; one table gives N whatever its code.
                    If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' The response entry repeats the request string and quotes the request's
                        ' KMR_Slno, so request and response rows can be matched.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        ' WriteLog is keyed by the KMR_Slno from the response log entry rather
                        ' than the request's, and records the serialised response, the current
                        ' time, the method name and the request string.
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(dsvalid))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                ' Failed validation returns the validation DataSet itself, so the caller receives
                ' the Error_Code and Error_Message produced by Checkvalidadmin_imei.
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dsvalid))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If

        Else

        End If
    End Function
    ''' <summary>
    ''' Follows the Minordata sequence but has a single outcome test: more than one table counts as
    ''' success, and no Error_Code in the result is inspected.
    ''' </summary>
    Public Function MinordetailsbyPAN(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, pan As String, Customfund As String) As String Implements ISmartService.MinordetailsbyPAN
        Dim reqparams() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, pan, Customfund}
        Dim reqparamnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,pan, Customfund"
        methodname = "MinordetailsbyPAN"
        responsestring = Preparereqrespstring(methodname, reqparams, reqparamnames)
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

        Dim connection As String = TamperProofStringDecode(pass, "KBCONSTR")
        If responsestring <> "" Then
            Dim dsvalid As DataSet = Checkvalidadmin_imei(reqparams, reqparamnames)
            If (dsvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                ' The data call receives the request log's KMR_Slno as its first argument, ahead
                ' of the decoded PAN and fund.
                encDataset = obj.GetMinordetailsbyPAN(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(pan), obj1.Decode(Customfund))
                ' Unlike Minordata, the table count alone chooses between the Y path and the N
                ' path with WriteLog.
                If encDataset.Tables.Count > 1 Then
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                    Return response
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dsvalid))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If

        Else

        End If
    End Function
    ''' <summary>
    ''' Validates the caller and device, then passes the decoded PAN and slno, with the request log
    ''' id, to MinorDeleteByValues. A result of more than one table is logged as success; anything
    ''' else is logged with N and written through WriteLog.
    ''' </summary>
    Public Function MinorDelete(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, pan As String, slno As String) As String Implements ISmartService.MinorDelete
        Dim reqparams() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, pan, slno}
        Dim reqparamnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,pan,slno"
        methodname = "MinorDelete"
        responsestring = Preparereqrespstring(methodname, reqparams, reqparamnames)
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

        Dim connection As String = TamperProofStringDecode(pass, "KBCONSTR")
        If responsestring <> "" Then
            Dim dsvalid As DataSet = Checkvalidadmin_imei(reqparams, reqparamnames)
            If (dsvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                encDataset = obj.MinorDeleteByValues(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(pan), obj1.Decode(slno))
                If encDataset.Tables.Count > 1 Then
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                    Return response
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dsvalid))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If
        Else
        End If
    End Function
    ''' <summary>
    ''' Decodes a fund and an account number and passes them, with the request log id, to
    ''' verifypanByValues. Validation, the table-count rule and the logging match MinorDelete.
    ''' </summary>
    Public Function verifypan(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String) As String Implements ISmartService.verifypan
        Dim reqparams() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno}
        Dim reqparamnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno"
        methodname = "verifypan"
        responsestring = Preparereqrespstring(methodname, reqparams, reqparamnames)
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        ' This call passes the key argument Fund to TamperProofStringDecode, where the minor calls
        ' pass KBCONSTR.
        Dim connection As String = TamperProofStringDecode(pass, "Fund")
        If responsestring <> "" Then
            Dim dsvalid As DataSet = Checkvalidadmin_imei(reqparams, reqparamnames)
            If (dsvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                encDataset = obj.verifypanByValues(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno))
                If encDataset.Tables.Count > 1 Then
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                    Return response
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsvalid))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dsvalid))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If
        Else
        End If
    End Function
    ''' <summary>
    ''' Extends verifypan with a bank account number, which is decoded and passed as the fourth
    ''' argument to verifyAcnoByValues. The same table-count rule and logging apply.
    ''' </summary>
    Public Function verifyAcno(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Acno As String, bnkacno As String) As String Implements ISmartService.verifyAcno
        Dim reqparams() As String = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, bnkacno}
        Dim reqparamnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno,bnkacno"

        methodname = "verifyAcno"
        responsestring = Preparereqrespstring(methodname, reqparams, reqparamnames)
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        Dim connection As String = TamperProofStringDecode(pass, "Fund")
        If responsestring <> "" Then
            Dim dsvalid As DataSet = Checkvalidadmin_imei(reqparams, reqparamnames)
            If (dsvalid.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsvalid.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess") Then
                encDataset = obj.verifyAcnoByValues(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(bnkacno))
                If encDataset.Tables.Count > 1 Then
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                    Return response
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsvalid))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response

                End If
            Else
                serialize = New JavaScriptSerializer()
                response = serialize.Serialize(ToDictionary(dsvalid))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                Return response
            End If

        Else

        End If
    End Function
    ''' <summary>
    ''' Both branches of the If read the appSettings entry named by strfund itself, so the fund code
    ''' alone selects the database. A missing key leaves AppSettings returning Nothing, ToString
    ''' then throws, and the Catch rethrows the exception to the caller.
    ''' </summary>
    Public Function InsertMailBackSOARequestInvestorStatus(strfund As String, trtype As String, acno As Long, chqno As String, Amc As String, Pan As String, Applino As String) As DataSet Implements ISmartService.InsertMailBackSOARequestInvestorStatus
        Dim ds As DataSet
        Try
            ds = New DataSet()
            Dim constring As String
            If strfund = "RMF" Then
                constring = ConfigurationSettings.AppSettings(strfund).ToString()
            Else
                constring = ConfigurationSettings.AppSettings(strfund).ToString()
            End If
            ' Every DataSet call in this class derives its connection string by passing the stored
            ' setting through TamperProofStringDecode with the key argument KBCONSTR.
            Dim connection As String = TamperProofStringDecode(constring, "KBCONSTR")
            Dim con As New SqlConnection(connection)
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Karvymfs_TransactionsStatus"
            cmd.CommandType = CommandType.StoredProcedure
            ' Because acno is a Long, AddWithValue sends it as a bigint; the other four values are
            ' sent as strings, unchanged.
            cmd.Parameters.AddWithValue("@i_TrType", trtype)
            cmd.Parameters.AddWithValue("@i_Appno", Applino)
            cmd.Parameters.AddWithValue("@i_PAN", Pan)
            cmd.Parameters.AddWithValue("@i_Acno", acno)
            cmd.Parameters.AddWithValue("@i_Chqno", chqno)
            ' CommandTimeout is measured in seconds, so the procedure may run for up to 1000
            ' seconds before the provider abandons it.
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            da.SelectCommand = cmd
            ' Fill opens the closed connection itself, adds one table for each result set the
            ' procedure returns, and closes the connection again, so callers receive a DataSet
            ' that may hold several tables.
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Always reads the mfdweb1 entry and forwards opt, email and PAN unchanged; any meaning of opt
    ''' is decided inside Karvymfs_emailpan_funds.
    ''' </summary>
    Public Function InsertMailBackSOARequestemailpan(opt As String, mailid As String, pan As String) As DataSet Implements ISmartService.InsertMailBackSOARequestemailpan
        Dim ds As New DataSet()
        Try
            Dim constring As String = ConfigurationSettings.AppSettings("mfdweb1").ToString()
            Dim connection As String = TamperProofStringDecode(constring, "KBCONSTR")
            Dim con As New SqlConnection(connection)
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Karvymfs_emailpan_funds"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@opt", opt)
            cmd.Parameters.AddWithValue("@email", mailid)
            cmd.Parameters.AddWithValue("@PAN", pan)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function InsertMailBackSOARequesttranactionReport(refno As String, reqtype As String, reqname As String, funds As String, fdt As DateTime, tdt As DateTime, rdt As DateTime, pswd As String) As DataSet Implements ISmartService.InsertMailBackSOARequesttranactionReport
        Dim ds As New DataSet()
        Try
            Dim constring As String = ConfigurationSettings.AppSettings("mfdweb").ToString()
            Dim connection As String = TamperProofStringDecode(constring, "KBCONSTR")
            Dim con As New SqlConnection(connection)
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Karvymfs_invtransreport"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@refno", refno)
            cmd.Parameters.AddWithValue("@reqtype", reqtype)
            cmd.Parameters.AddWithValue("@reqname", reqname)
            cmd.Parameters.AddWithValue("@funds", funds)
            cmd.Parameters.AddWithValue("@fdt", fdt)
            cmd.Parameters.AddWithValue("@tdt", tdt)
            cmd.Parameters.AddWithValue("@rdt", rdt)
            cmd.Parameters.AddWithValue("@pwd", pswd)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Takes no input: the reference type is the fixed literal WITR, so WB99_GetNextRefno_Cons
    ''' receives the same argument on every call, and any variation in the result comes from the
    ''' database.
    ''' </summary>
    Public Function InsertMailBackSOARequestRefNo() As DataSet Implements ISmartService.InsertMailBackSOARequestRefNo
        Dim ds As New DataSet()
        Try
            Dim constring As String = ConfigurationSettings.AppSettings("mfdweb1").ToString()
            Dim connection As String = TamperProofStringDecode(constring, "KBCONSTR")
            Dim con As New SqlConnection(connection)
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "WB99_GetNextRefno_Cons"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@Ref_type", "WITR")
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function InsertMailBackSOARequestNavSubsChkMailid(emailid As String) As DataSet Implements ISmartService.InsertMailBackSOARequestNavSubsChkMailid
        Dim ds As New DataSet()
        Try
            Dim constring As String = ConfigurationSettings.AppSettings("mfdweb1").ToString()
            Dim connection As String = TamperProofStringDecode(constring, "KBCONSTR")
            Dim con As New SqlConnection(connection)
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Karvymfs_InvNavSubsChkMailid"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@mailid", emailid)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function InsertMailBackSOARequestNavSubsMailidInsert(emailid As String) As DataSet Implements ISmartService.InsertMailBackSOARequestNavSubsMailidInsert
        Dim ds As New DataSet()
        Try
            Dim constring As String = ConfigurationSettings.AppSettings("mfdweb1").ToString()
            Dim connection As String = TamperProofStringDecode(constring, "KBCONSTR")
            Dim con As New SqlConnection(connection)
            Dim cmd As New SqlCommand()
            cmd.Connection = con
            cmd.CommandText = "Karvymfs_InvNavSubscribe"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@emailid1", emailid)
            cmd.CommandTimeout = 1000
            Dim da As New SqlDataAdapter()
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
