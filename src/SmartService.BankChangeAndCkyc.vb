' Service operations here share one request pipeline and two report helpers.
' SaveChangeBankDetails, Ktrack_Dist_DetailedTransaction_new and CKYC_ClientRequest_pan each build
' a request string from their inputs, write a "REQ" log row, validate the admin and device fields,
' call one business method on obj, serialize the resulting DataSet to JSON and write a "RES" log
' row tied to the request's KMR_Slno. They keep their working values in class-level fields such as
' methodname, responsestring, dsreq, encDataset and response, not in locals.
' Insertcapitalgainsbyemailid_new instead talks to SQL Server directly, registers a report request
' under a new reference number and mails an address that may come from getemailbasedonpan.
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports ValneTia.HelperClass
Imports System.Configuration
Imports Newtonsoft.Json
Imports System.Web.HttpUtility
Imports System.Web

Partial Public Class SmartService
    Implements ISmartService

#Region "-All-Functions-------------"
    ''' <summary>
    ''' Returns JSON in every branch that is reached, whether the result is a success, a validation
    ''' failure, a business failure or an exception, so callers read Error_Code from the payload
    ''' rather than catching faults.
    ''' </summary>
    Public Function SaveChangeBankDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal [params] As String) As String Implements ISmartService.SaveChangeBankDetails
#Region "Declaration-----"

        Dim myparams() As String
        Dim myField As String
        Dim Dsvalidedadmin, ds As DataSet
#End Region
        Try
            ' The six values sit in the same order as the six comma-separated names in myField.
            ' The pair is handed together to Preparereqrespstring and Checkvalidadmin_imei, so
            ' adding a parameter means extending both in step.
            Dim arr As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, [params]}
            myparams = arr
            myField = "Adminusername, Adminpassword, IMEI, OS, APKVer, params"
            methodname = "SaveChangeBankDetails"
            responsestring = Preparereqrespstring(methodname, myparams, myField)
            ' The request is logged before validation, so even a rejected call leaves a "REQ" row.
            ' Its KMR_Slno is reused for the business call and for the matching "RES" row.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When responsestring is empty no branch runs and the function reaches its end without
            ' a Return, so the caller receives Nothing.
            If responsestring <> "" Then
                Dsvalidedadmin = Checkvalidadmin_imei(myparams, myField)
                ' Both the code "500" and the message "Sucess", spelled exactly so, must match for
                ' the call to proceed. Any other pair sends the validation DataSet itself back as
                ' the response.
                If Dsvalidedadmin.Tables(0).Rows(0)("Error_Code").ToString = "500" And Dsvalidedadmin.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only this method URL-encodes its payload before passing it to obj1.Decode;
                    ' the other operations decode their raw arguments.
                    encDataset = obj.saveChangeBankDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(HttpUtility.UrlEncode([params])))
                    ' The success path needs at least two tables. A one-table result skips the
                    ' Error_Code test and is logged as "N" in the Else branch.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        ' An Error_Code of "0" is the only success case. It logs the response with
                        ' flag "Y" and writes no WriteLog entry.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString.Equals("0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0)("Error_Code").ToString.Equals("0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Whatever encDataset holds is serialized as is, so the caller sees the
                        ' business layer's own tables and columns.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(Dsvalidedadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception in the try block, including a failed request log or a missing
            ' validation row, becomes error code 115 carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pipeline as SaveChangeBankDetails. The admin, device and version fields
    ''' serve only for logging and validation, and the five report filters go on to the business
    ''' call.
    ''' </summary>
    Public Function Ktrack_Dist_DetailedTransaction_new(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal TrType As String, ByVal Invname As String, ByVal Arn As String, ByVal transflag As String) As String Implements ISmartService.Ktrack_Dist_DetailedTransaction_new
#Region "Declaration-----"

        Dim myparams() As String
        Dim myField As String
        Dim Dsvalidedadmin, ds As DataSet
#End Region
        Try
            Dim arr As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, TrType, Invname, Arn, transflag}
            myparams = arr
            myField = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, TrType, Invname, Arn, transflag"
            methodname = "Ktrack_Dist_DetailedTransaction_new"
            responsestring = Preparereqrespstring(methodname, myparams, myField)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dsvalidedadmin = Checkvalidadmin_imei(myparams, myField)
                If Dsvalidedadmin.Tables(0).Rows(0)("Error_Code").ToString = "500" And Dsvalidedadmin.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Each filter is decoded on its own before the call, in the order Fund,
                    ' TrType, Invname, Arn, transflag.
                    encDataset = obj.Ktrack_Dist_DetailedTransaction_new(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(TrType), obj1.Decode(Invname), obj1.Decode(Arn), obj1.Decode(transflag))
                    ' As in SaveChangeBankDetails, a result with a single table counts as a
                    ' failure here.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString.Equals("0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0)("Error_Code").ToString.Equals("0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(Dsvalidedadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Unlike the pipeline methods, this one skips the request log and admin validation and lets
    ''' exceptions reach the caller. It yields JSON only when a reference number row comes back;
    ''' otherwise it ends without a Return and gives Nothing.
    ''' </summary>
    Public Function Insertcapitalgainsbyemailid_new(ByVal Ref_type As String, ByVal fund As String, ByVal stDt As String, ByVal endDt As String, ByVal reptype As String, ByVal distUid As String, ByVal distCode As String, ByVal Email As String, ByVal zippwd As String, ByVal reptypedesc As String, ByVal EncType As String, ByVal reportno As String, ByVal trtype As String) As String Implements ISmartService.Insertcapitalgainsbyemailid_new
        Try
            Dim DtRes, DsResp As New DataSet
            Dim myString As String

            ' The "mfdweb" setting holds an encoded connection string that TamperProofStringDecode
            ' turns into a usable one before the connection is built.
            Dim encodedConnection As String = System.Configuration.ConfigurationSettings.AppSettings("mfdweb").ToString()
            myString = TamperProofStringDecode(encodedConnection, "KBCONSTR")
            Using oConnection As New SqlClient.SqlConnection(myString)
                ' The next reference number is always requested with "WBCAP", whatever Ref_type
                ' the caller passes.
                Using cmd As New SqlDataAdapter("WB99_GetNextRefno_Cons", oConnection)
                    cmd.SelectCommand.CommandType = CommandType.StoredProcedure
                    cmd.SelectCommand.Parameters.AddWithValue("@Ref_type", "WBCAP")
                    ' Fill opens the closed connection for this call and closes it again
                    ' afterwards. The second adapter reuses the same connection object in the same
                    ' way.
                    cmd.Fill(DtRes)
                    If DtRes.Tables.Count > 0 Then
                        If DtRes.Tables(0).Rows.Count > 0 Then
                            Dim refno As String
                            ' The prefix is joined to the returned number, so a trno of 1045 gives
                            ' refno "WBCAP1045". That value goes both to the insert and to the
                            ' success message.
                            refno = "WBCAP" + Convert.ToString(DtRes.Tables(0).Rows(0).Item("trno"))
                            ' This matches five letters, four digits and one letter, for
                            ' example "ABCDE1234F". It is anchored at both ends, so only a
                            ' value of exactly that shape matches.
                            Dim reg As New Regex("^[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}$")
                            ' The insert runs through a SqlDataAdapter and fills DtRes again, so
                            ' any result set it returns is added to the DataSet that holds the
                            ' reference number.
                            Using cmd12 As New SqlDataAdapter("Karvymfs_247SplReports_Insert", oConnection)
                                cmd12.SelectCommand.CommandType = CommandType.StoredProcedure
                                cmd12.SelectCommand.Parameters.AddWithValue("@fund", fund)
                                cmd12.SelectCommand.Parameters.AddWithValue("@stDt", stDt)
                                cmd12.SelectCommand.Parameters.AddWithValue("@endDt", endDt)
                                cmd12.SelectCommand.Parameters.AddWithValue("@reptype", reptype)
                                cmd12.SelectCommand.Parameters.AddWithValue("@distUid", distUid)
                                cmd12.SelectCommand.Parameters.AddWithValue("@distCode", distCode)
                                cmd12.SelectCommand.Parameters.AddWithValue("@refno", refno)
                                ' A matching value is stored as @Email unchanged, and only
                                ' afterwards is Email replaced by the address found for it. The
                                ' database row therefore keeps the raw input while the mail goes
                                ' to the looked-up address.
                                If reg.IsMatch(Email) Then
                                    cmd12.SelectCommand.Parameters.AddWithValue("@Email", Email)
                                    ' When no matching address exists, getemailbasedonpan returns
                                    ' Nothing and that is what sendmail receives.
                                    Email = getemailbasedonpan(Email)
                                Else
                                    cmd12.SelectCommand.Parameters.AddWithValue("@Email", Email)
                                End If

                                cmd12.SelectCommand.Parameters.AddWithValue("@zippwd", zippwd)
                                cmd12.SelectCommand.Parameters.AddWithValue("@reptypedesc", reptypedesc)
                                cmd12.SelectCommand.Parameters.AddWithValue("@EncType", EncType)
                                cmd12.SelectCommand.Parameters.AddWithValue("@reportno", reportno)
                                cmd12.SelectCommand.Parameters.AddWithValue("@trtype", trtype)
                                ' A timeout of 1000 seconds applies to the insert only. The
                                ' reference number query keeps the default.
                                cmd12.SelectCommand.CommandTimeout = 1000
                                cmd12.Fill(DtRes)
                                ' Mail is sent after the insert has completed. An exception thrown
                                ' by the insert therefore stops the mail as well as the response.
                                sendmail(Email)

                                ' The reply is built by hand rather than from the procedure's
                                ' output: a single table named "Table" holding one row with
                                ' Error_Code and Error_Message.
                                Dim Dt_Data As DataTable = DsResp.Tables.Add("Table")
                                Dim Dc_Coulmns As DataColumn

                                Dc_Coulmns = New DataColumn("Error_Code")
                                Dc_Coulmns.DataType = System.Type.GetType("System.String")
                                Dt_Data.Columns.Add(Dc_Coulmns)

                                Dc_Coulmns = New DataColumn("Error_Message")
                                Dc_Coulmns.DataType = System.Type.GetType("System.String")
                                Dt_Data.Columns.Add(Dc_Coulmns)

                                Dim Dr_NewRow As DataRow

                                Dr_NewRow = Dt_Data.NewRow()

                                Dr_NewRow("Error_Code") = "0"
                                ' With refno "WBCAP1045" the message ends in "reference
                                ' number:WBCAP1045", with no space after the colon.
                                Dr_NewRow("Error_Message") = "Your request for the report has been successfully registered with the reference number:" & refno
                                Dt_Data.Rows.Add(Dr_NewRow)
                                serialize = New JavaScriptSerializer
                                response = serialize.Serialize(ToDictionary(DsResp))
                                Return response
                            End Using
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' No error JSON is produced here. The exception passes to the service layer, unlike
            ' the code 115 responses of the pipeline methods.
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Looks up a stored email address for a given value and returns it, or Nothing when no row
    ''' qualifies. Failures are logged and rethrown, not swallowed.
    ''' </summary>
    Public Function getemailbasedonpan(ByVal pan As String) As String
        Dim str As String = Nothing
        Try
            ' This lookup uses the "KBOLT" setting, a different connection from the "mfdweb" one
            ' above, decoded with the same key string.
            Dim encodedConnection As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            Using conn1 As New SqlConnection(TamperProofStringDecode(encodedConnection, "KBCONSTR"))
                Using dda21 As New SqlDataAdapter("select top 1 email from panrepository   where app_pangno=@pan and isnull(email,'')<>''  and email like '%_@__%.__%'  order by lastupdt desc", conn1)
                    ' A Nothing argument is sent as an empty string, so the query still runs and
                    ' simply finds no rows.
                    dda21.SelectCommand.Parameters.AddWithValue("@pan", If(pan, String.Empty))
                    Dim dst1 As New DataSet
                    dda21.Fill(dst1)
                    If dst1.Tables.Count > 0 Then
                        If dst1.Tables(0).Rows.Count > 0 Then
                            str = Convert.ToString(dst1.Tables(0).Rows(0).Item("email"))
                        End If
                    End If
                End Using
            End Using
            ' Returns Nothing when the query yields no table or no row, so callers must handle a
            ' missing address.
            Return str

        Catch Ex As Exception
            ' The failure is logged with the pan as context before it is rethrown.
            WriteLog(Ex.Message, Ex.Source, DateTime.Now.ToString, "getemailbasedonpan()", pan)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same request-log, validate, call and response-log pipeline as
    ''' SaveChangeBankDetails, with the decoded Pan as the only business input.
    ''' </summary>
    Public Function CKYC_ClientRequest_pan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As String Implements ISmartService.CKYC_ClientRequest_pan
        Dim myparams() As String
        Dim myField As String
        Dim Dsvalidedadmin, ds As DataSet
        Try
            Dim arr As String() = New String() {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan}
            myparams = arr
            myField = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan"
            methodname = "CKYC_ClientRequest_pan"
            responsestring = Preparereqrespstring(methodname, myparams, myField)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dsvalidedadmin = Checkvalidadmin_imei(myparams, myField)
                If Dsvalidedadmin.Tables(0).Rows(0)("Error_Code").ToString = "500" And Dsvalidedadmin.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The decoded Pan and the request's KMR_Slno are passed to the CKYC method on
                    ' obj.
                    encDataset = obj.Ktrack_CKYC_ClientRequest_pan(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Pan))
                    ' Here a single table is enough to reach the Error_Code test. The other two
                    ' pipeline methods require more than one.
                    If encDataset.Tables.Count > 0 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        ' As elsewhere, only Error_Code "0" is logged with "Y" and skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString.Equals("0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf Not encDataset.Tables(0).Rows(0)("Error_Code").ToString.Equals("0") Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed admin check returns the validation DataSet, which lets the caller
                    ' see why the request was refused.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(Dsvalidedadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' As in the other methods, any exception becomes error code 115 with its message.
            ' It is logged only when dsreq holds a row.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The code 115 JSON is returned whether or not the inner logging succeeded.
            Return response
        End Try
    End Function

#End Region
End Class
