' Exposes four service operations that share one request pipeline. Each packs its arguments into
' an ordered array and turns it into a request string with Preparereqrespstring, then logs that
' string through SmartService_InserLogRequest. It then checks the admin credentials and device
' with Checkvalidadmin_imei, and only then calls the matching obj method with the logged request's
' KMR_Slno and the obj1.Decode form of its business arguments. The returned DataSet, or the
' validation DataSet when the check fails, goes through ToDictionary and JavaScriptSerializer to
' become a JSON string. methodname, responsestring, dsreq, encDataset, respDataset, serialize and
' response are not declared in these methods, so each call overwrites values that its later steps
' and its Catch block read back.
Imports System.ServiceModel.Activation
Imports System.Web.Script.Serialization
Partial Public Class SmartService
    Implements ISmartService



    ''' <summary>
    ''' Returns the profile result as JSON, or Nothing when the request string comes back empty;
    ''' Fund, Pan, Acno, Userid and Customfund are passed on, while Modulename is only part of the
    ''' validated and logged request.
    ''' </summary>
    Public Function GetProfileDataViaPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Pan As String, ByVal Acno As String, ByVal Userid As String, ByVal Customfund As String, ByVal Modulename As String) As String Implements ISmartService.GetProfileDataViaPan
        Try
            ' The upper bound 10 gives 11 slots, one per parameter, in the same order as the names
            ' in fields below.
            Dim req(10) As String
            req(0) = Adminusername
            req(1) = Adminpassword
            req(2) = IMEI
            req(3) = OS
            req(4) = APKVer
            req(5) = Fund
            req(6) = Pan
            req(7) = Acno
            req(8) = Userid
            req(9) = Customfund
            req(10) = Modulename


            ' Preparereqrespstring and Checkvalidadmin_imei both receive req together with this
            ' list, so adding or reordering a parameter means changing the array and this string
            ' in step.
            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Pan, Acno, Userid, Customfund, Modulename"
            methodname = "GetProfileDataViaPan"
            responsestring = Preparereqrespstring(methodname, req, fields)
            ' The request row is logged before validation so that its KMR_Slno exists for the
            ' back-end call and for every response log row; only Fundparam, not the Fund argument,
            ' is passed here through obj1.Decode.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When the request string is empty, no branch below runs and the function falls
            ' through to End Function, returning Nothing without a response log row.
            If Not responsestring = "" Then
                Dim dts As System.Data.DataSet
                ' Row 0 of the first table must carry Error_Code and Error_Message; a missing
                ' table or row throws and lands in the Catch block.
                dts = Checkvalidadmin_imei(req, fields)
                Dim checkCode = dts.Tables(0).Rows(0)("Error_Code").ToString
                Dim Message = dts.Tables(0).Rows(0)("Error_Message").ToString
                ' Both values must match exactly, including the spelling "Sucess", so a row with
                ' code "500" and any other message is treated as a failed check.
                If checkCode = "500" And Message = "Sucess" Then
                    ' The request's KMR_Slno is passed as the first argument, and each business
                    ' value goes through obj1.Decode before the call.
                    encDataset = obj.GetProfileDataViaPan(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Pan), obj1.Decode(Acno), obj1.Decode(Userid), obj1.Decode(Customfund))
                    ' A result is only examined for success when it has at least two tables; the
                    ' first table holds the status row read below.
                    If encDataset.Tables.Count > 1 Then
                        Select Case encDataset.Tables(0).Rows(0)("Error_Code").ToString
                            Case "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                                Return response
                            ' Together with Case "0" this covers every possible code, so no result
                            ' with two or more tables leaves the Select without returning.
                            Case Is <> "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                                ' Failures are also written with WriteLog, keyed by the KMR_Slno
                                ' of the response log row rather than the request row.
                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                                Return response
                        End Select
                    Else
                        ' For example, a result with one table whose Error_Code is "0" still takes
                        ' this path and is logged with "N".
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The caller receives the validation DataSet itself, so its Error_Code and
                    ' Error_Message describe why the call was refused.
                    response = serialize.Serialize(ToDictionary(dts))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception from the steps above, including a missing table or row, becomes an
            ' error built from Errorcode.Code0115 and the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the failure happened before dsreq was set, reading its row throws here; this
                ' inner Try keeps that from replacing the error response.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pipeline as GetProfileDataViaPan with only Fund, Acno and Pan passed on to
    ''' obj.GetSchemes_Ktrackgo.
    ''' </summary>
    Public Function GetSchemes_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Pan As String) As String Implements ISmartService.GetSchemes_Ktrackgo
        Try
            ' The upper bound 7 gives 8 slots, matching the 8 names in fields; here Acno comes
            ' before Pan, the reverse of GetProfileDataViaPan.
            Dim req(7) As String
            req(0) = Adminusername
            req(1) = Adminpassword
            req(2) = IMEI
            req(3) = OS
            req(4) = APKVer
            req(5) = Fund
            req(6) = Acno
            req(7) = Pan

            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, Pan"
            methodname = "GetSchemes_Ktrackgo"
            responsestring = Preparereqrespstring(methodname, req, fields)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If Not responsestring = "" Then
                Dim dts As System.Data.DataSet
                dts = Checkvalidadmin_imei(req, fields)
                Dim checkCode = dts.Tables(0).Rows(0)("Error_Code").ToString
                Dim Message = dts.Tables(0).Rows(0)("Error_Message").ToString
                If checkCode = "500" And Message = "Sucess" Then
                    ' Acno and Pan are passed in the same order as they sit in req.
                    encDataset = obj.GetSchemes_Ktrackgo(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(Pan))
                    If encDataset.Tables.Count > 1 Then
                        Select Case encDataset.Tables(0).Rows(0)("Error_Code").ToString
                            Case "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                ' A successful result gets only the "Y" response row and no
                                ' WriteLog entry.
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                                Return response
                            Case Is <> "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                                Return response
                        End Select
                    Else
                        serialize = New JavaScriptSerializer()
                        ' A result with a single table is serialized as it is, even if that table
                        ' reports success.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The caller receives the validation DataSet when the credential or device
                    ' check does not return "500" with "Sucess".
                    response = serialize.Serialize(ToDictionary(dts))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions are turned into the Code0115 error rather than being thrown to the
            ' caller.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging failures inside this block are swallowed so the error JSON is still
                ' returned.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Follows the shared pipeline and passes only the decoded Fund and Folio to
    ''' obj.GetFolioDetailsByFund.
    ''' </summary>
    Public Function GetFolioDetailsByFund(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, Folio As String) As String Implements ISmartService.GetFolioDetailsByFund
        Try
            ' The upper bound 6 gives 7 slots, matching the 7 names in fields.
            Dim req(6) As String
            req(0) = Adminusername
            req(1) = Adminpassword
            req(2) = IMEI
            req(3) = OS
            req(4) = APKVer
            req(5) = Fund
            req(6) = Folio

            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio"
            methodname = "GetFolioDetailsByFund"
            responsestring = Preparereqrespstring(methodname, req, fields)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If Not responsestring = "" Then
                Dim dts As System.Data.DataSet
                dts = Checkvalidadmin_imei(req, fields)
                Dim checkCode = dts.Tables(0).Rows(0)("Error_Code").ToString
                Dim Message = dts.Tables(0).Rows(0)("Error_Message").ToString
                If checkCode = "500" And Message = "Sucess" Then
                    ' The first argument is the KMR_Slno from row 0 of the request log result.
                    encDataset = obj.GetFolioDetailsByFund(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Folio))
                    If encDataset.Tables.Count > 1 Then
                        ' Only the Error_Code in row 0 of the first table decides the log flag;
                        ' the other tables are serialized as they are.
                        Select Case encDataset.Tables(0).Rows(0)("Error_Code").ToString
                            Case "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                                Return response
                            Case Is <> "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                                ' WriteLog receives the current time as DateTime.Now.ToString(),
                                ' so its format follows the current culture.
                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                                Return response
                        End Select
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validation result is returned instead of calling the back end.
                    response = serialize.Serialize(ToDictionary(dts))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The response stays the Code0115 error even when the logging below fails.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Takes the same parameters as GetFolioDetailsByFund and runs the same pipeline; only the
    ''' back-end call differs.
    ''' </summary>
    Public Function Visualimpaire_Save(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, Folio As String) As String Implements ISmartService.Visualimpaire_Save
        Try
            ' The upper bound 6 gives 7 slots, one for each name in fields.
            Dim req(6) As String
            req(0) = Adminusername
            req(1) = Adminpassword
            req(2) = IMEI
            req(3) = OS
            req(4) = APKVer
            req(5) = Fund
            req(6) = Folio

            Dim fields As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Folio"
            methodname = "Visualimpaire_Save"
            responsestring = Preparereqrespstring(methodname, req, fields)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If Not responsestring = "" Then
                Dim dts As System.Data.DataSet
                dts = Checkvalidadmin_imei(req, fields)
                Dim checkCode = dts.Tables(0).Rows(0)("Error_Code").ToString
                Dim Message = dts.Tables(0).Rows(0)("Error_Message").ToString
                If checkCode = "500" And Message = "Sucess" Then
                    ' Fund and Folio are decoded with obj1.Decode before obj.Visualimpaire_Save
                    ' receives them, along with the request's KMR_Slno.
                    encDataset = obj.Visualimpaire_Save(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Folio))
                    If encDataset.Tables.Count > 1 Then
                        Select Case encDataset.Tables(0).Rows(0)("Error_Code").ToString
                            Case "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                ' The "Y" flag is written only when there are at least two tables
                                ' and the first reports Error_Code "0".
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                                Return response
                            Case Is <> "0"
                                serialize = New JavaScriptSerializer()
                                response = serialize.Serialize(ToDictionary(encDataset))
                                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                                Return response
                        End Select
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' This path is logged with "N" and WriteLog no matter what Error_Code the
                        ' single table holds.
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' Here dts, not encDataset, becomes the response, because the back-end call
                    ' was never made.
                    response = serialize.Serialize(ToDictionary(dts))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The error JSON is built before any logging is attempted, so it can be returned even
            ' when logging throws.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
