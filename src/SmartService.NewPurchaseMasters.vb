' Four service operations share one request pipeline, each forwarding decoded arguments to a
' different backend method on obj. Each call builds a request string from its arguments and their
' names, logs it as a REQ row, and checks the caller through Checkvalidadmin_imei. On success it
' decodes its arguments with obj1.Decode, calls the backend, and turns the returned DataSet into
' JSON through ToDictionary and JavaScriptSerializer. It then logs a RES row linked to the request
' by its KMR_Slno. Working values such as methodname, responsestring, dsreq, encDataset and
' response are shared fields rather than locals, so each call overwrites what the previous one
' left. Failures are logged with flag N and also written through WriteLog, while successes get a
' flag Y row only.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Configuration
Imports System.Security.Cryptography
Imports System.Xml.XPath
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Math
Imports MFDLL
Imports System.Web.HttpContext
Imports System.Web.Script.Serialization
Imports Newtonsoft

Partial Public Class SmartService
    Implements ISmartService




    ''' <summary>
    ''' Returns JSON built from the DataSet that obj.GetProfdetByPAN_New gives for the decoded PAN
    ''' and Fund, or from the validation or error result when an earlier step fails. If
    ''' Preparereqrespstring yields an empty string, no branch returns, and the function ends with
    ''' its default value, Nothing.
    ''' </summary>
    Public Function GetProfiledetailsByPAN(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, PAN As String, Fund As String) As String Implements ISmartService.GetProfiledetailsByPAN
        Try
            ' paramexp1 names the entries of param1 in the same order, and both go to
            ' Preparereqrespstring and Checkvalidadmin_imei. Adding or removing a parameter
            ' therefore means updating both lines together.
            Dim param1 As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Fund}
            Dim paramexp1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, PAN, Fund"

            ' methodname is set before the request string is built, so the log rows and any later
            ' WriteLog call carry this operation's name.
            methodname = "GetProfiledetailsByPAN"
            responsestring = Preparereqrespstring(methodname, param1, paramexp1)

            ' The request is logged before validation, so even rejected callers get a REQ row.
            ' dsreq keeps that row, and the KMR_Slno in its table 0 row 0 is what every response
            ' log below refers back to.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (Not responsestring = "") Then

                ' Checkvalidadmin_imei receives the raw, still encoded values. Only the exact pair
                ' of code 500 with message Sucess lets the call proceed; any other pair, for
                ' example code 500 with another message, falls to the Else branch, where the
                ' validation DataSet itself becomes the response.
                Dim dsckh As DataSet = Checkvalidadmin_imei(param1, paramexp1)
                If dsckh.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsckh.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' Only PAN and Fund are decoded and forwarded; the credential and device
                    ' arguments serve validation and logging only.
                    encDataset = obj.GetProfdetByPAN_New(obj1.Decode(PAN), obj1.Decode(Fund))
                    ' A result with one table counts as a failure without Error_Code being read.
                    ' With two or more tables, Error_Code in table 0 row 0 decides the outcome, so
                    ' that table needs a row or the access throws and the Catch block answers.
                    If encDataset.Tables.Count > 1 Then
                        ' Code 0 is the only outcome logged with flag Y, and it skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' Any nonzero code, such as 1, still returns the backend JSON to the
                            ' client but is logged with flag N. WriteLog then records the JSON
                            ' under the KMR_Slno of the new RES row rather than that of the REQ
                            ' row.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response


                        End If

                    Else
                        ' With a single table there is no Error_Code check, so the whole DataSet
                        ' is serialized and logged as a failure.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If

                Else
                    ' The JSON here is the validation result, so the client sees the validator's
                    ' code and message instead of any backend data.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsckh))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)


                    Return response

                End If

            End If

        Catch ex As Exception
            ' Any exception above, including index errors from empty tables, becomes an error
            ' DataSet from obj.GetErrorcode with Errorcode.Code0115 and the exception message, so
            ' the client gets JSON instead of a fault.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' Logging here reads dsreq. If the exception came from the REQ logging call itself,
            ' dsreq holds no row for this call, and the read can throw into the inner Catch.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response


        End Try
    End Function

    ''' <summary>
    ''' Follows the same pipeline with obj.CreateFolio_newpurchase as the backend. The ByVal
    ''' modifiers match the VB default and change nothing.
    ''' </summary>
    Public Function NewpurFolioCreation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Trantype As String, ByVal Id As String) As String Implements ISmartService.NewpurFolioCreation

        Try
            Dim param1 As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Trantype, Id}
            Dim paramexp1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Trantype, Id"


            methodname = "NewpurFolioCreation"
            responsestring = Preparereqrespstring(methodname, param1, paramexp1)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (Not responsestring = "") Then

                Dim dsckh As DataSet = Checkvalidadmin_imei(param1, paramexp1)
                If dsckh.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsckh.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' Unlike the other operations, Adminusername and Adminpassword are decoded and
                    ' passed to the backend along with Trantype and Id. The backend therefore
                    ' receives the credentials in decoded form after validation accepted them
                    ' encoded.
                    encDataset = obj.CreateFolio_newpurchase(obj1.Decode(Adminusername), obj1.Decode(Adminpassword), obj1.Decode(Trantype), obj1.Decode(Id))

                    ' The same two-table rule applies: a one-table result skips the Error_Code
                    ' check and is logged as a failure.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code 0 here is the only case written with flag Y and without a
                        ' WriteLog entry.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' A nonzero code is still returned to the client unchanged; only the
                            ' log flag and the extra WriteLog entry differ from the success
                            ' branch.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response


                        End If


                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If


                Else
                    ' A rejected caller never reaches CreateFolio_newpurchase, so no decoding
                    ' happens on this path.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsckh))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)


                    Return response

                End If
            End If

        Catch ex As Exception
            ' Failures anywhere in the pipeline end here with a Code0115 error, and the folio
            ' result is not returned.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response


        End Try


    End Function

    ''' <summary>
    ''' Follows the same pipeline with obj.KTrack_GenerateOTP_PAN as the backend. Fund, OtpPin,
    ''' MobileNo, TranType, modulename and customfund are the values forwarded after decoding.
    ''' </summary>
    Public Function GenerateOTP_PAN(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, OtpPin As String, MobileNo As String, TranType As String, modulename As String, customfund As String) As String Implements ISmartService.GenerateOTP_PAN

        Try
            Dim param1 As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, OtpPin, MobileNo, TranType, modulename, customfund}
            Dim paramexp1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, OtpPin, MobileNo, TranType, modulename, customfund"


            methodname = "GenerateOTP_PAN"
            responsestring = Preparereqrespstring(methodname, param1, paramexp1)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (Not responsestring = "") Then

                Dim dsckh As DataSet = Checkvalidadmin_imei(param1, paramexp1)
                If dsckh.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsckh.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' The fifth backend argument is the fixed string "400", not a caller value. It
                    ' is neither decoded nor part of param1, so it does not appear in the logged
                    ' request string.
                    encDataset = obj.KTrack_GenerateOTP_PAN(obj1.Decode(Fund), obj1.Decode(OtpPin), obj1.Decode(MobileNo), obj1.Decode(TranType), "400", obj1.Decode(modulename), obj1.Decode(customfund))
                    ' The outcome rule is the same as elsewhere: more than one table and
                    ' Error_Code 0 in table 0 row 0 mean success.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            ' The RES log call passes the request string, not the JSON response,
                            ' so on failure the response text is kept only through WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response


                        End If

                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If


                Else
                    ' A failed check returns the validator's DataSet as JSON, and the OTP backend
                    ' is never called.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsckh))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)


                    Return response

                End If
            End If

        Catch ex As Exception
            ' The exception message is embedded in the error DataSet and so reaches the client in
            ' the JSON.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response


        End Try
    End Function
    ''' <summary>
    ''' Follows the same pipeline with obj.GetMasterData_SIPmaster as the backend.
    ''' </summary>
    Public Function GetMasterSIP(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, opt As String, fund As String, astscheme As String, Customfund As String, Requid As String, Reqsource As String) As String Implements ISmartService.GetMasterSIP
        Try
            ' param1 holds ten values ending with Requid, and only these are seen by
            ' Preparereqrespstring and Checkvalidadmin_imei.
            Dim param1 As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, opt, fund, astscheme, Customfund, Requid}
            Dim paramexp1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, opt, fund, astscheme, Customfund, Requid"


            methodname = "GetMasterSIP"
            responsestring = Preparereqrespstring(methodname, param1, paramexp1)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (Not responsestring = "") Then

                Dim dsckh As DataSet = Checkvalidadmin_imei(param1, paramexp1)
                If dsckh.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dsckh.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then


                    ' opt, fund, astscheme, Customfund and Requid are decoded and passed in that
                    ' order, which must match the backend's parameter order because all are
                    ' strings and a swap would not be caught by the compiler.
                    encDataset = obj.GetMasterData_SIPmaster(obj1.Decode(opt), obj1.Decode(fund), obj1.Decode(astscheme), obj1.Decode(Customfund), obj1.Decode(Requid))
                    ' As in the other operations, a one-table result is logged as a failure
                    ' without reading Error_Code.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))

                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response


                        End If

                    Else
                        ' The full DataSet is serialized here, whatever its single table contains.
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))

                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If


                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsckh))

                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)


                    Return response

                End If
            End If

        Catch ex As Exception
            ' Any exception, including one from decoding, is reported as Code0115 with the
            ' exception message.
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response


        End Try
    End Function


End Class
