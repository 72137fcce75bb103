' Serves three operations (a city list, confirmation data for a re-initiated purchase, and a
' transaction re-initiation) that all follow one pipeline: log the request, validate the admin
' credentials and device, call a backend method on obj, then serialize the resulting DataSet to
' JSON and return it. methodname, responsestring, dsreq, encDataset, serialize, response and
' respDataset are not locals of these methods, so every call overwrites them as it runs. The
' request log row written first supplies a KMR_Slno serial that links the later response log row.
' Failures are logged with flag "N" and also sent to WriteLog, while successes are logged with "Y"
' only.
Imports System.ServiceModel.Activation
Imports System.Web.Script.Serialization
Imports System.Data
Imports System.Web
Imports DotNetIntegrationKit
Imports iTextSharp.text.pdf
Imports iTextSharp.text


Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns the city list as JSON. The only argument the backend lookup receives is the serial
    ''' from the request log row, so the request must be logged before this lookup runs.
    ''' </summary>
    Public Function GetCities(adminusername As String, adminpassword As String, imei As String, os As String, apkver As String) As String Implements ISmartService.GetCities
        Try
            ' param holds the raw values in the same order as the comma-separated names in para.
            ' Preparereqrespstring and Checkvalidadmin_imei both receive this pair, so adding an
            ' argument means extending both together.
            Dim param As String() = {adminusername, adminpassword, imei, os, apkver}
            Dim para As String = "adminusername, adminpassword, imei, os, apkver"
            methodname = "GetCities"
            ' The text built here from the method name and the parameter pair becomes the REQ log
            ' entry and is also passed to every WriteLog call below.
            responsestring = Preparereqrespstring(methodname, param, para)
            ' The request is logged as "REQ" before validation. The first row of the returned
            ' dsreq carries KMR_Slno, which every later log call reads, so a dsreq without rows
            ' makes those reads throw into the Catch.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' Processing continues only when a request string was actually built.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(param, para)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess", spelled as here. And does not short-circuit, so both columns are read
                ' on every call, and a missing column throws into the Catch.
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.GetCities(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString)
                    ' A result counts as a success only if it has more than one table. A
                    ' single-table result is answered and logged as a failure even when its
                    ' Error_Code is "0". For example, two tables with code "0" are logged as "Y"
                    ' without WriteLog, while one table with code "0" is logged as "N" and passed
                    ' to WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' ToDictionary turns the DataSet into a dictionary, which
                            ' JavaScriptSerializer writes out as the JSON reply. In this method
                            ' the same text is stored as the response log entry.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' A failed backend result is also passed to WriteLog with the log
                            ' serial, the reply, the current time, the method name and the request
                            ' string.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' When validation fails, the reply is the validation DataSet itself, so the
                    ' client receives its Error_Code and Error_Message instead of backend data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes error 115 carrying the exception text. The response log
            ' still reads dsreq, so this path logs only when the request was logged before the
            ' failure.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns confirmation data for a re-initiated purchase as JSON. Unlike GetCities, the backend
    ''' receives no log serial; it receives Fund, Ihno and Customfund.
    ''' </summary>
    Public Function ShowpurchaseconfirmationData_reinitiate(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Ihno As String, ByVal Customfund As String) As String Implements ISmartService.ShowpurchaseconfirmationData_reinitiate
        Try
            Dim param As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Ihno, Customfund}
            Dim para As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Ihno,Customfund"
            methodname = "ShowpurchaseconfirmationData_reinitiate"
            responsestring = Preparereqrespstring(methodname, param, para)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim pass1 As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(param, para)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only this backend call receives values decoded through obj1.Decode;
                    ' validation and logging above used the raw arguments held in param.
                    encDataset = obj.Getpurchaseconfirmationdata_reintiate(obj1.Decode(Fund), obj1.Decode(Ihno), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Every response log row in this method stores responsestring, the
                            ' prepared request text, as its third argument. The serialized reply
                            ' goes only to the client and to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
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
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception is answered as error 115 with the exception text. It is logged only
            ' when the dsreq row was written at the start.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Re-initiates a transaction and returns the backend result as JSON, following the same
    ''' validate, call, log and serialize steps as the two methods above.
    ''' </summary>
    Public Function Ktrack_ReinitiateTransaction(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Trtype As String, ByVal Ihno As String, ByVal Invdistflag As String, ByVal Customfund As String) As String Implements ISmartService.Ktrack_ReinitiateTransaction
        Try
            Dim param As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Trtype, Ihno, Invdistflag, Customfund}
            Dim para As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Trtype, Ihno, Invdistflag,Customfund"
            methodname = "Ktrack_ReinitiateTransaction"
            responsestring = Preparereqrespstring(methodname, param, para)

            ' In this method Fundparam passes through obj1.Decode before every log call, whereas
            ' the other two methods log it unchanged.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(param, para)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The log serial goes first, followed by the five decoded transaction
                    ' arguments in the order the backend call takes them.
                    encDataset = obj.Ktrack_ReinitiateTransaction(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Trtype), obj1.Decode(Ihno), obj1.Decode(Invdistflag), obj1.Decode(Customfund))

                    ' As in the other methods, a single-table result falls through to the failure
                    ' branch below, whatever its code.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Here too, the validation DataSet is returned as the reply and logged with
                    ' "N".
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes error 115 carrying the exception text, as in the other two
            ' methods.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging here reads dsreq. If that read or the log write throws, the inner Catch
                ' discards the error and the 115 reply is still returned.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
