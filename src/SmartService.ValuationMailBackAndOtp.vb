Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net
Imports System.Web.Script.Serialization
Imports DotNetIntegrationKit
Imports System.Xml.Serialization


Partial Public Class SmartService
    Implements ISmartService

    '---------  Authenticated  Method---------


#Region "MF"

    ''' <summary>
    ''' Serves client requests through two patterns. GetRedGuideLoad, GenerateOTP_New and
    ''' GenerateOTP_EmailOrMob follow the shared pipeline: build and log the request string, check
    ''' the admin and device with Checkvalidadmin_imei, decode the arguments, call the data layer,
    ''' and return the DataSet as JSON. The response is then logged with "Y" or "N", and WriteLog is
    ''' called on each failure. GrandfthrNAVStmt and the two InsertMailBackSOARequest methods skip
    ''' validation and logging. They call stored procedures directly, using a connection string read
    ''' from app settings and decoded with TamperProofStringDecode. The pipeline methods share
    ''' responsestring, dsreq, encDataset, respDataset, serialize, response and flag, which are not
    ''' declared here. Each call sets these before reading them, so one call's values are
    ''' overwritten by the next.
    ''' </summary>
    Public Function GetRedGuideLoad(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Text As String) As String Implements ISmartService.GetRedGuideLoad
        ' Holds the admin and device validation result. It is returned to the caller, serialized,
        ' only when validation fails.
        Dim ds As DataSet
        Try
            Dim arr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Text}
            Dim params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,Text"
            methodname = "GetRedGuideLoad"
            ' arr and params are kept in the same order, because Preparereqrespstring pairs each
            ' name with the value at its position.
            responsestring = Preparereqrespstring(methodname, arr, params)
            ' The request is logged before validation, so rejected calls are logged too. Its
            ' KMR_Slno ties every later response log and the data call to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When the request string is empty, no branch runs and the function returns Nothing
            ' without logging a response.
            If responsestring <> "" Then
                ds = Checkvalidadmin_imei(arr, params)
                ' And does not short-circuit, so both cells are read. Any code other than "500"
                ' with the exact text "Sucess" goes to the rejection branch.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Text is decoded once, whatever the OS. The request's KMR_Slno is passed so
                    ' the data layer can link its work to the request log.
                    encDataset = obj.fnGetRedGuideLoad(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Text))
                    ' Error_Code is inspected only when the data layer returns at least two
                    ' tables. With zero or one table, the dataset goes straight to the "N" branch
                    ' below.
                    If encDataset.Tables.Count > 1 Then
                        ' Reading EncryptionFlag requires that column in the first table whenever
                        ' two or more tables come back. If it is missing, the read throws and the
                        ' call ends in the error 115 path.
                        flag = (encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString())
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with "Y" and skips WriteLog. The caller gets the
                            ' full dataset, all tables included, as JSON.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Any non-zero Error_Code is still returned as the whole dataset. It
                            ' is logged with "N", and WriteLog is keyed by the KMR_Slno of the new
                            ' response log row.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' With one table or none, the dataset is returned as it is, with no check
                        ' of Error_Code.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On rejection, the validation dataset itself becomes the response, so the
                    ' caller sees its Error_Code and Error_Message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes error code 115, and the exception message is included in the
            ' JSON returned to the caller.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging is wrapped separately so the error response is still returned when the
            ' response log or WriteLog fails.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Runs without admin or device validation and without request or response logging. The four
    ''' arguments are each decoded once and passed on as stored procedure parameters.
    ''' </summary>
    Public Function GrandfthrNAVStmt(ByVal pan As String, ByVal email As String, ByVal pwd As String, ByVal ip As String) As String Implements ISmartService.GrandfthrNAVStmt
        Dim arr As New ArrayList
        Dim reader As SqlDataReader
        Dim dsNav As New DataSet
        Try
            Dim pannum As String = obj1.Decode(pan)
            Dim emlid As String = obj1.Decode(email)
            Dim pwd1 As String = obj1.Decode(pwd)
            Dim ip1 As String = obj1.Decode(ip)
            Dim strkarvy As String
            Dim connection As SqlConnection
            Dim command As SqlCommand
            Dim adapter As SqlDataAdapter

            arr = New ArrayList
            dsNav = New DataSet

            ' The connection string comes from the "MFDWEB" app setting. It is stored encoded and
            ' only becomes usable after TamperProofStringDecode with the "KBCONSTR" key.
            strkarvy = ConfigurationSettings.AppSettings.Item("MFDWEB").ToString
            strkarvy = TamperProofStringDecode(strkarvy, "KBCONSTR")
            connection = New SqlConnection(strkarvy)
            command = New SqlCommand
            command.Connection = connection
            command.CommandText = "kmfs_Grandfathered_Navstmt"
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@PAN", pannum)
            command.Parameters.AddWithValue("@EmailId", emlid)
            command.Parameters.AddWithValue("@PWD", pwd1)
            command.Parameters.AddWithValue("@ip", ip1)
            ' CommandTimeout is in seconds, so the procedure may run for up to 1000 seconds before
            ' SqlClient throws.
            command.CommandTimeout = 1000
            adapter = New SqlDataAdapter
            adapter.SelectCommand = command
            ' SqlDataAdapter.Fill opens the closed connection itself and closes it again after
            ' loading, which is why no Open call appears. Each result set becomes one table.
            adapter.Fill(dsNav)
            serialize = New JavaScriptSerializer()
            ' Every table the procedure returns ends up in the JSON through ToDictionary, with no
            ' Error_Code check.
            response = serialize.Serialize(ToDictionary(dsNav))
            Return response

        Catch ex As Exception
            ' Exceptions here are not turned into error JSON. They propagate to the caller of the
            ' service method.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other operations, this returns a DataSet rather than JSON, and it passes emailid
    ''' and Password on without decoding. It shares its stored procedure with
    ''' InsertMailBackSOARequestByPanRpt.
    ''' </summary>
    Public Function InsertMailBackSOARequestEmailPortfoliovaluation(ByVal emailid As String, ByVal Password As String) As DataSet Implements ISmartService.InsertMailBackSOARequestEmailPortfoliovaluation
        Dim dsError As New DataSet
        Dim XMLData As String = ""
        Dim IP As String = ""
        Dim dsret As New DataSet
        Try
            Dim strkarvy As String
            Dim connection As SqlConnection
            Dim command As SqlCommand
            Dim adapter As SqlDataAdapter

            strkarvy = ConfigurationSettings.AppSettings.Item("mfdweb").ToString
            strkarvy = TamperProofStringDecode(strkarvy, "KBCONSTR")
            connection = New SqlConnection(strkarvy)
            command = New SqlCommand
            command.Connection = connection
            command.CommandText = "SET_Mailback_PortfolioDetails"
            command.CommandType = CommandType.StoredProcedure

            ' Fund, PAN, IPAddress and PageType are sent as empty strings, so only the email and
            ' password carry request data into the procedure.
            command.Parameters.AddWithValue("@Fund", "")
            command.Parameters.AddWithValue("@PAN", "")
            command.Parameters.AddWithValue("@Emailid", emailid)
            command.Parameters.AddWithValue("@Password", Password)
            command.Parameters.AddWithValue("@IPAddress", "")
            command.Parameters.AddWithValue("@PageType", "")
            ' The timeout is 1000 seconds, the same as the other direct procedure calls in this
            ' file.
            command.CommandTimeout = 1000

            adapter = New SqlDataAdapter
            adapter.SelectCommand = command
            adapter.Fill(dsret)
            Return dsret
        Catch ex As Exception
            ' On any exception, a one-table dataset is built with string columns ErrorCode and
            ' Message. These names differ from the Error_Code column read elsewhere, so callers
            ' must look for ErrorCode here.
            Dim col1, col As DataColumn
            Dim row As DataRow
            Dim sampleTable As DataTable = dsError.Tables.Add("Table")
            col = New DataColumn("ErrorCode")
            col.DataType = System.Type.GetType("System.String")
            sampleTable.Columns.Add(col)
            col1 = New DataColumn("Message")
            col1.DataType = System.Type.GetType("System.String")
            sampleTable.Columns.Add(col1)
            row = sampleTable.NewRow
            row("Message") = "An Error Occured While Processing Your Request"
            ' The fixed code "100" and generic message are returned in place of the exception
            ' details, which are not recorded anywhere in this method.
            row("ErrorCode") = "100"
            sampleTable.Rows.Add(row)
            Return dsError
        End Try
    End Function

    ''' <summary>
    ''' Has no admin or device validation and no logging. All six arguments are decoded once and
    ''' mapped one-to-one onto the parameters of SET_Mailback_PortfolioDetails.
    ''' </summary>
    Public Function InsertMailBackSOARequestByPanRpt(ByVal funds As String, ByVal pan As String, ByVal pswd As String, ByVal myIp As String, ByVal pagetype As String, ByVal emailid As String) As String Implements ISmartService.InsertMailBackSOARequestByPanRpt
        Dim email As String
        Dim ip As String
        Dim Pageref As String
        Dim PAN1 As String
        Dim fund1 As String
        Dim passwd As String
        Dim XMLData As String = ""
        Dim strIP As String = ""
        Dim dsret As New DataSet
        Try
            fund1 = obj1.Decode(funds)
            PAN1 = obj1.Decode(pan)
            email = obj1.Decode(emailid)
            passwd = obj1.Decode(pswd)
            ip = obj1.Decode(myIp)
            Pageref = obj1.Decode(pagetype)
            Dim strkarvy As String
            Dim connection As SqlConnection
            Dim command As SqlCommand
            Dim adapter As SqlDataAdapter

            strkarvy = ConfigurationSettings.AppSettings.Item("mfdweb").ToString

            strkarvy = TamperProofStringDecode(strkarvy, "KBCONSTR")
            connection = New SqlConnection(strkarvy)
            command = New SqlCommand
            command.Connection = connection
            command.CommandText = "SET_Mailback_PortfolioDetails"
            command.CommandType = CommandType.StoredProcedure

            ' Parameter names must match the stored procedure's, since AddWithValue binds by name
            ' and not by position.
            command.Parameters.AddWithValue("@Fund", fund1)
            command.Parameters.AddWithValue("@PAN", PAN1)
            command.Parameters.AddWithValue("@Emailid", email)
            command.Parameters.AddWithValue("@Password", passwd)
            command.Parameters.AddWithValue("@IPAddress", ip)
            command.Parameters.AddWithValue("@PageType", Pageref)
            command.CommandTimeout = 1000

            adapter = New SqlDataAdapter

            adapter.SelectCommand = command
            adapter.Fill(dsret)
            serialize = New JavaScriptSerializer()
            ' The procedure's result sets are returned as JSON without checking any error column,
            ' so callers must read the procedure's own status fields.
            response = serialize.Serialize(ToDictionary(dsret))
            Return response
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions become error code 115 with the exception message. Unlike the logged
            ' operations, nothing is written to the request log or WriteLog.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Return response
        End Try
    End Function


    ''' <summary>
    ''' pan reaches the data layer but is absent from arr and params. It is therefore neither part
    ''' of the logged request string nor seen by Checkvalidadmin_imei.
    ''' </summary>
    Public Function GenerateOTP_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal Amount As String, ByVal pan As String, ByVal modulename As String, ByVal customfund As String) As String Implements ISmartService.GenerateOTP_New
        Dim ds As DataSet
        Try
            Dim arr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio, OtpPin, MobileNo, TranType, Amount, modulename, customfund}
            Dim params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio, OtpPin, MobileNo, TranType,Amount, modulename, customfund"
            methodname = "GenerateOTP_New"
            responsestring = Preparereqrespstring(methodname, arr, params)
            ' The fund for the log entry is the decoded Fund argument rather than Fundparam, so
            ' request and response logs are filed under the caller's fund.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fund), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ds = Checkvalidadmin_imei(arr, params)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Each client field is decoded once. The fixed string "400" always fills the
                    ' slot after TranType, and the request's KMR_Slno leads the argument list.
                    encDataset = obj.KTrack_GenerateOTP_New(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Folio), obj1.Decode(OtpPin), obj1.Decode(MobileNo), obj1.Decode(TranType), "400", obj1.Decode(Amount), obj1.Decode(pan), obj1.Decode(modulename), obj1.Decode(customfund))
                    If encDataset.Tables.Count > 1 Then
                        flag = (encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString())
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Fund is decoded again here rather than reused from a local value.
                            ' Each log call therefore decodes the same input independently.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Failures returned by the OTP call are sent back unchanged as JSON.
                            ' WriteLog records the response against the response log row.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If decoding Fund is what failed in the first place, it fails again here. The
                ' inner Catch then skips logging and the error 115 response is still returned.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Logs and validates all fifteen inputs, in signature order. Fund, decoded, selects where the
    ''' request and response logs are filed.
    ''' </summary>
    Public Function GenerateOTP_EmailOrMob(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal [Email] As String, ByVal TranType As String, ByVal Pan As String, ByVal Fund As String, ByVal CommMod As String, ByVal modulename As String, ByVal customfund As String, ByVal Validatepan As String) As String Implements ISmartService.GenerateOTP_EmailOrMob
        Dim ds As DataSet
        Try
            Dim arr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, OtpPin, MobileNo, [Email], TranType, Pan, Fund, CommMod, modulename, customfund, Validatepan}
            Dim params As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, OtpPin, MobileNo, Email, TranType, Pan, Fund, CommMod, modulename, customfund, Validatepan"
            methodname = "GenerateOTP_EmailOrMob"
            responsestring = Preparereqrespstring(methodname, arr, params)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fund), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ds = Checkvalidadmin_imei(arr, params)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' An empty string always fills the slot after TranType, and Validatepan is
                    ' passed last. Every client field is decoded once, whatever the OS.
                    encDataset = obj.KTrack_GenerateOTP_EmailOrMob(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(OtpPin), obj1.Decode(MobileNo), obj1.Decode([Email]), obj1.Decode(TranType), "", obj1.Decode(Pan), obj1.Decode(CommMod), obj1.Decode(modulename), obj1.Decode(customfund), obj1.Decode(Validatepan))
                    If encDataset.Tables.Count > 1 Then
                        ' As in the other operations, two or more returned tables require an
                        ' EncryptionFlag column in the first table. Otherwise the read throws into
                        ' the error 115 path.
                        flag = (encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString())
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with "Y" under the decoded Fund, and WriteLog is
                            ' not called.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then

                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' When validation rejects the call, the OTP is never generated and the
                    ' validation dataset is what the caller receives.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging of the exception response uses the same KMR_Slno link as the normal
                ' paths. Any failure while logging is ignored.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
            End Try
            Return response
        End Try
    End Function
#End Region

End Class
