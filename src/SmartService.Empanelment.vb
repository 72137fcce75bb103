Imports System.Net.Mail
Imports System.Web.Services
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization
Imports System.ServiceModel.Syndication
Imports System.Web.Security.AntiXss
Imports System.Web
Imports System.Web.Script.Serialization.JavaScriptSerializer
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Activation

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Logs the request, checks the admin login and device, then passes the five decoded
    ''' distributor fields (email, agent_pin, mobile, pan, arncode) on to be saved. The JSON text of
    ''' whichever dataset decides the outcome is returned and logged against the request's KMR_Slno.
    ''' </summary>
    Public Function SaveDist_EmpanelmentForm(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, _
                  ByVal apkver As String, ByVal email As String, ByVal agent_pin As String, ByVal mobile As String, ByVal pan As String, ByVal arncode As String) As String Implements ISmartService.SaveDist_EmpanelmentForm
        Try
            ' The values and the comma-separated names in str1 are always passed as a pair, so
            ' they must keep the same count and order when an argument is added or moved.
            Dim params() As String = {adminusername, adminpassword, imei, os, apkver, email, agent_pin, mobile, pan, arncode}
            Dim str1 = "adminusername, adminpassword, imei, os, apkver, email, agent_pin, mobile, pan, arncode"
            ' methodname and responsestring are class-level fields, not locals. They are set here
            ' so that WriteLog and the Catch block can read them later in this same call.
            methodname = "SaveDist_EmpanelmentForm"
            responsestring = Preparereqrespstring(methodname, params, str1)
            ' The request row is written before any validation. Its KMR_Slno is then sent to the
            ' save call and to every response log row, including the one written from the Catch
            ' block.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' If responsestring is empty, no branch returns. The function then returns Nothing and
            ' writes no response row.
            If responsestring <> "" Then
                Dim dsresult As DataSet = Checkvalidadmin_imei(params, str1)
                ' Both tests always run, because And does not short-circuit. A check that returns
                ' "500" with the message "Success" in standard spelling fails this test and goes
                ' to the Else branch.
                If dsresult.Tables(0).Rows(0)("Error_Code").ToString = "500" And dsresult.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The credentials stop here. Only the five form fields are decoded, and they
                    ' must be given in the order the obj method expects.
                    encDataset = obj.SaveDist_EmpanelmentForm(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(email), obj1.Decode(agent_pin), obj1.Decode(mobile), obj1.Decode(pan), obj1.Decode(arncode))
                    ' The table count is tested before Error_Code. A result with one table whose
                    ' Error_Code is "0" still skips the success branch and goes to the Else
                    ' branch, where it is logged with "N".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' This is the only path that logs the response with the "Y" flag and
                            ' does not call WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog is keyed by the response row's KMR_Slno, not the request
                            ' row's. The time is passed as text in the current culture's format.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A dataset with too few tables is still serialized whole, so the caller
                        ' sees whatever Error_Code the obj method put in it.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed login or device check sends back the check's own dataset, in the
                    ' same JSON shape as a failed save.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsresult))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including one from indexing an empty table, becomes error code 115,
            ' with ex.Message included in the JSON sent to the client.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' dsreq is Nothing if the exception came from the request log call itself. The
                ' dereference then throws, and the inner Catch swallows it.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Same flow as SaveDist_EmpanelmentForm, but seven fields after the five credentials are
    ''' decoded and passed on: fund, otp, mobile, email, arncode, active and ipadd.
    ''' </summary>
    Public Function GenerateEmpanelOtp(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, _
                  ByVal apkver As String, ByVal fund As String, ByVal otp As String, ByVal mobile As String, ByVal email As String, ByVal arncode As String, _
                  ByVal active As String, ByVal ipadd As String) As String Implements ISmartService.GenerateEmpanelOtp
        Try
            ' There are twelve values here and twelve names in str1, in the same order. Both lists
            ' must change together.
            Dim params() As String = {adminusername, adminpassword, imei, os, apkver, fund, otp, mobile, email, arncode, active, ipadd}
            Dim str1 = "adminusername, adminpassword, imei, os, apkver, fund, otp, mobile, email, arncode, active, ipadd"
            methodname = "GenerateEmpanelOtp"
            responsestring = Preparereqrespstring(methodname, params, str1)
            ' The KMR_Slno from this row is the first argument of obj.GenerateEmpanelOtp and the
            ' key for every response log row below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsresult As DataSet = Checkvalidadmin_imei(params, str1)
                If dsresult.Tables(0).Rows(0)("Error_Code").ToString = "500" And dsresult.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The decoded values follow the order of the params array minus its first five
                    ' entries. Reordering one list without the other sends fields into the wrong
                    ' slots.
                    encDataset = obj.GenerateEmpanelOtp(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(fund), obj1.Decode(otp), obj1.Decode(mobile), obj1.Decode(email), obj1.Decode(arncode), obj1.Decode(active), obj1.Decode(ipadd))
                    ' Success again needs more than one table and an Error_Code of "0". The "500"
                    ' code means success only for the admin check above.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The failed check's dataset is returned as is, so the OTP fields are never
                    ' decoded on this path.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsresult))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message reaches the client inside the code 115 response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Same flow again, carrying only arncode and otp past the credential check to the obj method
    ''' that validates the OTP.
    ''' </summary>
    Public Function ValidateEmpanelOtp(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, _
                  ByVal apkver As String, ByVal arncode As String, ByVal otp As String) As String Implements ISmartService.ValidateEmpanelOtp
        Try
            ' There are seven values here, matching the seven names in str1 in order.
            Dim params() As String = {adminusername, adminpassword, imei, os, apkver, arncode, otp}
            Dim str1 = "adminusername, adminpassword, imei, os, apkver, arncode, otp"
            methodname = "ValidateEmpanelOtp"
            responsestring = Preparereqrespstring(methodname, params, str1)
            ' The request is logged even when validation later fails, so every call leaves a REQ
            ' row.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' Checkvalidadmin_imei gets the full params array with the credentials; only the
                ' later call drops them.
                Dim dsresult As DataSet = Checkvalidadmin_imei(params, str1)
                If dsresult.Tables(0).Rows(0)("Error_Code").ToString = "500" And dsresult.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only arncode and otp are decoded. An OTP mismatch comes back through
                    ' Error_Code and is not tested in this method.
                    encDataset = obj.ValidateEmpanelOtp(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(arncode), obj1.Decode(otp))
                    ' For example, two tables with Error_Code "0" return with a "Y" log row, while
                    ' two tables with any other code return with an "N" row plus a WriteLog entry.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On a failed admin check, the returned JSON comes from Checkvalidadmin_imei,
                    ' not from OTP validation.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dsresult))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Error code 115 covers every exception, so the caller cannot tell a lookup failure
            ' from a logging failure.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The response is returned whether or not the nested logging succeeded.
            Return response
        End Try
    End Function
End Class
