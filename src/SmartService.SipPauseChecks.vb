' Four service operations, for transaction confirmation and SIP pause work, share one pipeline.
' Each packs its raw arguments with a matching name list, builds a request string, writes a
' request log row and checks the admin credentials and device through Checkvalidadmin_imei. It
' then calls a data method with decoded arguments and serializes the returned DataSet to JSON. The
' log row number KMR_Slno from the request log links the later response log row, and three
' operations also hand it to their data call. State passes through class fields such as
' methodname, responsestring, dsreq, encDataset and response rather than locals, so each catch
' block sees whatever its try block set before failing.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Data.OleDb
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Partial Public Class SmartService
    Implements ISmartService

#Region " Methods "

    ''' <summary>
    ''' Fetches confirmation data for the transaction described by TrType, RefNo, PaymentType,
    ''' BankId, Upi_OrderId, UserId and Fund. Unlike the other three operations, it does not pass
    ''' the request log number to its data call.
    ''' </summary>
    Function ShowTrxnConfirmationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal TrType As String, ByVal RefNo As String, ByVal PaymentType As String, ByVal BankId As String, ByVal Upi_OrderId As String, ByVal UserId As String, ByVal Fund As String) As String Implements ISmartService.ShowTrxnConfirmationData
        Try
            ' Keep this array and the name list below in the same order. Both are passed together
            ' to Preparereqrespstring and to Checkvalidadmin_imei.
            Dim ar() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, TrType, RefNo, PaymentType, BankId, Upi_OrderId, UserId, Fund}
            Dim methodparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Trtype, RefNo, PaymentType, BankId, Upi_OrderId, UserId,Fund"
            ' methodname is a class field, not a local. It labels the request string and the
            ' WriteLog entries, and the catch block reads it as well.
            methodname = "ShowTrxnConfirmationData"
            responsestring = Preparereqrespstring(methodname, ar, methodparam)
            ' Logs the incoming request with type REQ and flag Y. The returned dsreq supplies
            ' KMR_Slno, which every response log call in this method uses to tie its row to this
            ' request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim constr As String
            constr = TamperProofStringDecode(pass, "KBCONSTR")
            ' An empty request string skips all work. Control then leaves the Try without reaching
            ' a Return, so the function returns Nothing.
            If (responsestring <> "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, methodparam)
                ' Validation passes only when the first row carries Error_Code "500" together with
                ' Error_Message "Sucess", spelled exactly so. Any other pair sends the validation
                ' DataSet back through the final Else. Because And evaluates both sides, both
                ' columns must exist, and an empty table makes Rows(0) throw into the catch block.
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The business arguments go through obj1.Decode before reaching the data
                    ' layer, so they must arrive in the form that Decode accepts. The credential
                    ' and device fields are not decoded here.
                    encDataset = obj.Gettrxnconfirmationdata(obj1.Decode(TrType), obj1.Decode(RefNo), obj1.Decode(PaymentType), obj1.Decode(BankId), obj1.Decode(Upi_OrderId), obj1.Decode(UserId), obj1.Decode(Fund))
                    ' Success needs more than one table. For example, two tables with Error_Code
                    ' "0" log RES with flag Y and return without calling WriteLog. A single table
                    ' with Error_Code "0" still takes the failure branch below, logging flag N and
                    ' calling WriteLog.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Failure responses are recorded twice. The database response log gets
                            ' flag N, and WriteLog stores the serialized response and a timestamp
                            ' under the KMR_Slno of the new response row.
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
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    ' On failed validation the validation DataSet itself, not a data result,
                    ' becomes the reply.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Any exception, including missing tables or rows in the DataSets read above, becomes
            ' a Code0115 error DataSet carrying the exception message.
            response = serialize.Serialize(ToDictionary((obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            ' Logging is wrapped separately so that a failure here does not stop the error
            ' response. This covers, for example, dsreq lacking a row or the log calls themselves
            ' throwing.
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
    ''' Sends the log number, then Fund, scheme, plan, acno, pauseihno, sipregihno, freq, sipstdt,
    ''' sipenddt, pausesipstdt, pausesipenddt, amt and reportingdt, to Fn_PauseSIPValidations. The
    ''' resulting DataSet comes back as JSON.
    ''' </summary>
    Function SIPPauseVAlidation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal plan As String, ByVal scheme As String, ByVal acno As String, ByVal pauseihno As String,
                           ByVal sipregihno As String, ByVal freq As String, ByVal sipstdt As String, ByVal sipenddt As String, ByVal pausesipstdt As String, ByVal pausesipenddt As String, ByVal amt As String, ByVal reportingdt As String) As String Implements ISmartService.SIPPauseVAlidation

        Try
            ' The array puts scheme before plan, the reverse of the parameter list. methodparam
            ' follows the array, so the two stay aligned, and any reordering must change both
            ' together.
            Dim ar() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, scheme, plan, acno, pauseihno, sipregihno, freq, _
                                     sipstdt, sipenddt, pausesipstdt, pausesipenddt, amt, reportingdt}
            Dim methodparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,scheme, plan, acno, pauseihno,sipregihno, freq, sipstdt, sipenddt, pausesipstdt, pausesipenddt, amt, reportingdt"
            ' The label written to the request string and to WriteLog is SIPVAlidation, not the
            ' function name. Searches of the logs for this operation must use that text.
            methodname = "SIPVAlidation"
            responsestring = Preparereqrespstring(methodname, ar, methodparam)
            ' Unlike the operations that decode a connection string first, this one goes straight
            ' from logging the request to the validity check.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, methodparam)
                ' This is the same gate as in the other operations: only the "500" and "Sucess"
                ' pair lets the validation call proceed.
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' The first argument is the KMR_Slno of the request log row just written,
                    ' linking the validation call to its log entry. The remaining arguments are
                    ' decoded in the order the data method expects: Fund, scheme, plan, then the
                    ' rest as listed.
                    encDataset = obj.Fn_PauseSIPValidations(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(scheme), _
                                                              obj1.Decode(plan), obj1.Decode(acno), obj1.Decode(pauseihno), obj1.Decode(sipregihno), _
                                                              obj1.Decode(freq), obj1.Decode(sipstdt), obj1.Decode(sipenddt), obj1.Decode(pausesipstdt), obj1.Decode(pausesipenddt), obj1.Decode(amt), obj1.Decode(reportingdt))

                    ' A single-table result is treated as a failure regardless of its Error_Code.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only this success path skips WriteLog; the response is recorded in
                            ' the database log with flag Y alone.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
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
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Exceptions from the decoding, the data call or the DataSet lookups all end here as a
            ' Code0115 response.
            response = serialize.Serialize(ToDictionary((obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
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
    ''' Passes the decoded SrtDt, Count and Fund, with the request log number, to
    ''' Ktrack_PauseSipEnddt and returns its DataSet as JSON. Any date computation happens inside
    ''' that data method, not here.
    ''' </summary>
    Public Function PauseSIPEnddateDecider(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal SrtDt As String, _
                                 ByVal Count As String, ByVal Fund As String) As String Implements ISmartService.PauseSIPEnddateDecider

        Try
            ' The array order matches methodparam element for element. A new argument must be
            ' added to both in the same position.
            Dim ar() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, SrtDt, Count, Fund}
            Dim methodparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, SrtDt, Count, Fund"
            methodname = "PauseSIPEnddateDecider"
            responsestring = Preparereqrespstring(methodname, ar, methodparam)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim constr As String
            constr = TamperProofStringDecode(pass, "KBCONSTR")
            If (responsestring <> "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, methodparam)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' All three business arguments are decoded here, while the log number is
                    ' passed unchanged as read from dsreq.
                    encDataset = obj.Ktrack_PauseSipEnddt(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(SrtDt), obj1.Decode(Count), obj1.Decode(Fund))

                    ' Two or more tables with Error_Code "0" form the only outcome logged with
                    ' flag Y. Every other outcome is logged with N and also sent to WriteLog.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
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
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' The reply keeps the JSON shape of the other paths because the error DataSet goes
            ' through the same ToDictionary and serializer.
            response = serialize.Serialize(ToDictionary((obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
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
    ''' Sends the decoded Fund, acno and trtype, with the request log number, to
    ''' Fn_SchemesPauseSipCancelation and returns the resulting DataSet as JSON.
    ''' </summary>
    Public Function GetSchemesPauseSIPCancellation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal acno As String, ByVal trtype As String) As String Implements ISmartService.GetSchemesPauseSIPCancellation

        Try
            Dim ar() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, acno, trtype}
            Dim methodparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,acno,trtype"
            methodname = "GetSchemesPauseSIPCancellation"
            ' responsestring is a class field that the catch block reuses when logging a failure,
            ' so it must be set before any call that can throw.
            responsestring = Preparereqrespstring(methodname, ar, methodparam)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, methodparam)
                ' When validation fails, the DataSet from Checkvalidadmin_imei is serialized and
                ' returned in place of any scheme data.
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Decoding happens inside the argument list, so a value that obj1.Decode
                    ' rejects throws before the data call and lands in the catch block.
                    encDataset = obj.Fn_SchemesPauseSipCancelation(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), _
                                                              obj1.Decode(acno), obj1.Decode(trtype))

                    ' The first table carries Error_Code, and a second table is required for the
                    ' reply to count as a success.
                    If (encDataset.Tables.Count > 1) Then
                        If (encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf (encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0") Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The response log row is written before WriteLog because WriteLog is
                            ' keyed by that row's KMR_Slno.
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
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' The exception message is placed in the error DataSet and therefore reaches the
            ' caller inside the JSON reply.
            response = serialize.Serialize(ToDictionary((obj.GetErrorcode(Errorcode.Code0115, ex.Message))))
            ' If logging fails again inside this block, the failure is swallowed, and the caller
            ' still receives the Code0115 response.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

#End Region

End Class
