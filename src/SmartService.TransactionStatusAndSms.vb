' Exposes five service operations that each check the caller's admin credentials and device
' details, run one backend lookup or action, and return the outcome as a JSON string. Every
' operation follows the same sequence: pack the raw parameters into an array with a matching
' comma-separated name list, build a request string with Preparereqrespstring, write a REQ log
' entry whose KMR_Slno identifies the call, validate with Checkvalidadmin_imei, decode the
' business parameters with obj1.Decode and call the backend, then serialize the returned DataSet
' and write a RES log entry tied to that KMR_Slno. Successes are logged with flag Y; validation
' failures, backend error codes and exceptions are still returned as JSON, but are logged with
' flag N and also sent to WriteLog. The names methodname, responsestring, dsreq, encDataset,
' respDataset, serialize and response are assigned but not declared in these methods, so their
' values live outside each call and are overwritten step by step.
Imports System.Runtime.Serialization.Json
Imports System.ServiceModel.Web
Imports DotNetIntegrationKit
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Data
Imports System.Math

Imports Microsoft.Reporting
Imports Microsoft.Reporting.WebForms
Imports System.Web.Script.Serialization
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports Microsoft.JScript
Imports Newtonsoft

Partial Public Class SmartService

    Implements ISmartService

#Region "Prisavo Services"



    ''' <summary>
    ''' Returns the status for the transaction number IhNo as a JSON string. The credential, device
    ''' and version arguments are used only for validation and logging, and IhNo is decoded before
    ''' the lookup.
    ''' </summary>
    Public Function GetTransactionStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IhNo As String) As String Implements ISmartService.GetTransactionStatus
        Try
            ' Declaring ar(5) gives indexes 0 through 5, six slots for six parameters, and each
            ' slot must sit at the same position as its name in Fields.
            Dim ar(5) As String ' first field value minus 1
            ar(0) = Adminusername
            ar(1) = Adminpassword
            ar(2) = IMEI
            ar(3) = OS
            ar(4) = APKVer
            ar(5) = IhNo
            Dim Fields As String
            ' These names are kept in the same order as ar, so adding a parameter means extending
            ' both the array bound and this list together.
            Fields = "Adminusername, Adminpassword, IMEI, OS, APKVer, IhNo"
            methodname = "GetTransactionStatus"
            ' The prepared string is written into the REQ entry and reused in every later RES
            ' entry and WriteLog call, so it must be built before any logging happens.
            responsestring = Preparereqrespstring(methodname, ar, Fields)
            ' The REQ entry is written before validation, so rejected calls are recorded too. Row
            ' 0 of its first table supplies KMR_Slno, which the lookup and every RES entry below
            ' use to refer back to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            ' When the prepared string is empty, no branch runs and the function reaches its end
            ' without a Return, so it returns Nothing instead of JSON.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, Fields)
                ' Validation passes only when the first row carries Error_Code 500 together with
                ' the message spelled Sucess. Any other pair sends the validation DataSet itself
                ' back to the caller. And evaluates both comparisons, so both columns must be
                ' present.
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The REQ KMR_Slno is passed along with the decoded IhNo, while ar and the
                    ' logs keep the raw IhNo that the caller sent.
                    encDataset = obj.fngetTrnxStatus(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(IhNo))
                    ' The result counts as usable only with at least two tables. With one table or
                    ' none, the else branch returns whatever came back as a failure. With two or
                    ' more, row 0 of the first table must hold Error_Code, or the read throws into
                    ' the catch block.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code 0 marks success: the RES entry is flagged Y and WriteLog is
                        ' skipped. Any other code falls to the ElseIf branch, so one of the two
                        ' branches always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The RES entry receives the prepared request string as its response
                            ' text, so the serialized JSON reaches only WriteLog, and only on
                            ' failure paths.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog takes its key from the RES entry's KMR_Slno rather than
                            ' from dsreq, so the RES insert must succeed before this line can run.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Fewer than two tables is treated as a failure but is still returned, so
                        ' the caller receives the serialized content of any tables that do exist.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The caller sees the error code and message that Checkvalidadmin_imei
                    ' produced, and no backend call is made.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception becomes an error built from Errorcode.Code0115 and the exception
            ' message. This includes a missing table, row or column in the checks above.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' These log calls need row 0 of dsreq. If the exception came from the REQ log or
            ' earlier, that row may be unusable, which is why they sit in their own Try.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Decodes the fund, mobile number and message, hands them to KTrack_SendSMSMessage together
    ''' with the REQ KMR_Slno, and returns that call's DataSet as JSON.
    ''' </summary>
    Public Function SendMessageSMS(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal MobileNo As String, ByVal Msg As String) As String Implements ISmartService.SendMessageSMS
        Try
            ' Eight parameters fill indexes 0 through 7, with Msg in the last slot.
            Dim ar(7) As String ' first field value minus 1
            ar(0) = Adminusername
            ar(1) = Adminpassword
            ar(2) = IMEI
            ar(3) = OS
            ar(4) = APKVer
            ar(5) = Fund
            ar(6) = MobileNo
            ar(7) = Msg
            Dim Fields As String
            Fields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, MobileNo, Msg"
            methodname = "SendMessageSMS"
            responsestring = Preparereqrespstring(methodname, ar, Fields)
            ' Unlike the other operations, which log under Fundparam, this one logs the REQ entry
            ' and every RES entry under the decoded Fund argument, so Decode runs on Fund before
            ' validation.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fund), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, Fields)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The mobile number and message are decoded only for this call, while ar and
                    ' the logs keep their raw forms.
                    encDataset = obj.KTrack_SendSMSMessage(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(MobileNo), obj1.Decode(Msg))
                    If encDataset.Tables.Count > 1 Then
                        ' EncryptionFlag is read from row 0 of the first table before Error_Code
                        ' is checked. A result with two tables but no such column or row therefore
                        ' throws and ends in the catch block.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On a non-zero code this RES entry is also logged under the decoded
                            ' Fund, matching the REQ entry.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Decode(Fund) runs again here. If it is what threw, it throws again inside this
                ' Try, and the error JSON is returned without a log entry.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fund), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Passes the REQ KMR_Slno and the decoded Opt, Fund, SchemeType and plntype to
    ''' GetMasterData_Newpurchase_All and returns its DataSet as JSON.
    ''' </summary>
    Public Function GetMasterNewpur_All(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Opt As String, ByVal Fund As String, ByVal SchemeType As String, ByVal plntype As String) As String Implements ISmartService.GetMasterNewpur_All
        Try
            ' Nine parameters give indexes 0 through 8, with plntype in slot 8.
            Dim ar(8) As String ' first field value minus 1
            ar(0) = Adminusername
            ar(1) = Adminpassword
            ar(2) = IMEI
            ar(3) = OS
            ar(4) = APKVer
            ar(5) = Opt
            ar(6) = Fund
            ar(7) = SchemeType
            ar(8) = plntype
            Dim Fields As String
            Fields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Opt, Fund, SchemeType, Plntype"
            methodname = "GetMasterNewpur_All"
            responsestring = Preparereqrespstring(methodname, ar, Fields)
            ' This call is logged under Fundparam, not under the Fund argument supplied here.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, Fields)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The four filters are decoded and passed in argument order. Adminusername
                    ' through APKVer are used only for validation and logging.
                    encDataset = obj.GetMasterData_Newpurchase_All(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Opt), obj1.Decode(Fund), obj1.Decode(SchemeType), obj1.Decode(plntype))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success entry is flagged Y with no WriteLog call, the same as in
                            ' the other operations.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Returns the DataSet from fnGetNavGraph_Karvymfs for the decoded Fund, Scheme and flag as a
    ''' JSON string.
    ''' </summary>
    Public Function GetNAVGraph_PrisavoMFS(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal flag As String) As String Implements ISmartService.GetNAVGraph_PrisavoMFS
        Try
            ' Nine slots, 0 through 8, for the nine parameters.
            Dim ar(8) As String ' first field value minus 1
            ar(0) = Adminusername
            ar(1) = Adminpassword
            ar(2) = IMEI
            ar(3) = OS
            ar(4) = APKVer
            ar(5) = Fund
            ar(6) = Scheme
            ar(7) = Plan
            ' The flag parameter hides any member of the same name inside this method, so this
            ' slot holds the caller's value.
            ar(8) = flag
            Dim Fields As String
            Fields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Plan, flag"
            ' The REQ entry, RES entries and WriteLog all record this call as GetNAVGraph_New, not
            ' under the function's own name.
            methodname = "GetNAVGraph_New"
            responsestring = Preparereqrespstring(methodname, ar, Fields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, Fields)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Plan is validated and logged through ar but is not passed to the lookup.
                    ' Unlike the other operations, no KMR_Slno is sent with the request.
                    encDataset = obj.fnGetNavGraph_Karvymfs(obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(flag))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The RES entry still links back to the REQ KMR_Slno, even though the
                            ' lookup itself never received it.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Looks up through fngetGuardianPan with the REQ KMR_Slno and the decoded Fund and Acno, and
    ''' returns the DataSet as JSON.
    ''' </summary>
    Public Function GetGuardianPanByFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String Implements ISmartService.GetGuardianPanByFolio
        Try
            ' Seven parameters fill indexes 0 through 6, with Acno last.
            Dim ar(6) As String ' first field value minus 1
            ar(0) = Adminusername
            ar(1) = Adminpassword
            ar(2) = IMEI
            ar(3) = OS
            ar(4) = APKVer
            ar(5) = Fund
            ar(6) = Acno
            Dim Fields As String
            ' No space follows the comma before Acno, unlike the other names; the order still
            ' matches ar.
            Fields = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,Acno"
            methodname = "GetGuardianPanByFolio"
            responsestring = Preparereqrespstring(methodname, ar, Fields)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(ar, Fields)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Fund and Acno are decoded only for this call, so the logs and validation see
                    ' the encoded forms.
                    encDataset = obj.fngetGuardianPan(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(Acno))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A zero Error_Code gives a Y entry and no WriteLog call.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with fewer than two tables is still serialized and returned,
                        ' but it is logged as a failure.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception text is embedded in the returned JSON through GetErrorcode with
            ' Errorcode.Code0115.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

#End Region


End Class
