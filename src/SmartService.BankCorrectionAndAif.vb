' Runs four service operations through one request pipeline; they differ only in the parameters
' taken and the obj data method called. Each builds a request string from its parameter values and
' names, inserts a REQ log row and keeps that row's KMR_Slno serial, checks the admin and device
' values with Checkvalidadmin_imei, then calls its data method with the serial and the inputs
' passed through obj1.Decode. The resulting DataSet becomes JSON through ToDictionary and
' JavaScriptSerializer, and a RES log row is inserted against the request serial; every failure
' path that builds a reply also goes to WriteLog. methodname, responsestring, dsreq, encDataset,
' response, respDataset and serialize are class-level fields rather than locals, so each catch
' block reads whatever the try left in them. Exceptions come back as a Code0115 JSON reply and are
' not thrown to the caller.
Imports System.ServiceModel.Activation
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Data
Imports ValneTia.GetData
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Xml.Serialization


Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Passes Pan, Bank, DistFlag and Entby, each through obj1.Decode, to
    ''' obj.SaveNctBankCorrectionDetails along with the request serial. The reply is that method's
    ''' DataSet as JSON when the admin and device check passes, and the validation DataSet when it
    ''' fails.
    ''' </summary>
    Public Function SaveNctBankCorrection(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal Bank As String, ByVal DistFlag As String, ByVal Entby As String) As String Implements ISmartService.SaveNctBankCorrection
        Try
            ' reqparam holds the values as received, in the same order as the names in reqname.
            ' The two always travel together to Preparereqrespstring and Checkvalidadmin_imei, so
            ' a new parameter belongs at the same position in both.
            Dim reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, Bank, DistFlag, Entby}
            Dim reqname = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, Bank, DistFlag, Entby"
            ' methodname is a class field, and it is set before anything here can throw, so
            ' WriteLog in the catch block reports this operation.
            methodname = "SaveNctBankCorrection"
            responsestring = Preparereqrespstring(methodname, reqparam, reqname)
            ' The REQ row is inserted before validation, so rejected requests also get a serial.
            ' The KMR_Slno in dsreq's first row links every later RES row to this request and is
            ' the first argument to the data method.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' If Preparereqrespstring returns "", no branch runs. The function then reaches End
            ' Function without a Return, so the caller gets Nothing and no RES row is written.
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqname)
                ' A pass is Error_Code "500" together with Error_Message spelled exactly "Sucess".
                ' Any other pair, such as "500" with "Success", takes the rejection branch. VB's
                ' And evaluates both sides, and a validation table with no rows throws here, which
                ' ends in the Code0115 reply.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Inputs go through obj1.Decode only at this point; the log insert and the
                    ' validation above received them as sent.
                    encDataset = obj.SaveNctBankCorrectionDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Pan), obj1.Decode(Bank), obj1.Decode(DistFlag), obj1.Decode(Entby))

                    ' The status row is read from table 0, with result tables after it. Two tables
                    ' with Error_Code "0" log "Y" and skip WriteLog. A DataSet with one table goes
                    ' to the "N" branch below even when its Error_Code is "0".
                    If encDataset.Tables.Count > 1 Then
                        ' The status row must carry an EncryptionFlag column, or this read throws
                        ' into the catch.
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success RES row records responsestring, the request text, with
                            ' "Y". The serialized reply itself is passed neither to this insert
                            ' nor to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog gets the serial of the new RES row taken from respDataset,
                            ' not the request serial. It also gets the serialized reply, the
                            ' current time as text, methodname and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' With one table or none, whatever came back is still serialized and
                        ' returned, and it is marked "N".
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On rejection the client receives the validation DataSet itself, with its own
                    ' Error_Code and message, and the data method is never called.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Exceptions are turned into a normal JSON string from GetErrorcode(Errorcode.Code0115, ex.Message)
            ' instead of being rethrown.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' This reads the serial from dsreq, so it logs only when the request row was
            ' inserted before the exception.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pipeline as SaveNctBankCorrection but takes nineteen inputs. The fourteen
    ''' after the five admin and device values are decoded and passed, in the order given, to
    ''' obj.getElssReport after the request serial.
    ''' </summary>
    Public Function SaveElssReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ReqBy As String, ByVal Fund As String, ByVal EmailId As String, ByVal Folio As String, ByVal Pan As String, ByVal Soapwd As String, ByVal SoaFlag As String, ByVal Broker As String, ByVal BrokerMail As String, ByVal UserId As String, ByVal LoginFlag As String, ByVal FromDate As String, ByVal ToDate As String, ByVal StmtFlag As String) As String Implements ISmartService.SaveElssReport

        Try

            Dim reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, ReqBy, Fund, EmailId, Folio, Pan, Soapwd, SoaFlag, Broker, BrokerMail, UserId, LoginFlag, FromDate, ToDate, StmtFlag}
            Dim reqname = "Adminusername, Adminpassword, IMEI, OS, APKVer, ReqBy, Fund, EmailId, Folio, Pan, Soapwd, SoaFlag, Broker, BrokerMail, UserId, LoginFlag, FromDate, ToDate, StmtFlag"
            methodname = "SaveElssReport"
            ' responsestring is built from all nineteen values, so it is the text stored with both
            ' the REQ and RES rows for this call.
            responsestring = Preparereqrespstring(methodname, reqparam, reqname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqname)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Every argument is a String, so swapping two of them, such as FromDate and
                    ' ToDate, still compiles and sends the wrong values. The order here must match
                    ' getElssReport's parameter list. No date parsing happens at this point.
                    encDataset = obj.getElssReport(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(ReqBy), obj1.Decode(Fund), obj1.Decode(EmailId), obj1.Decode(Folio), obj1.Decode(Pan), obj1.Decode(Soapwd), obj1.Decode(SoaFlag), obj1.Decode(Broker), obj1.Decode(BrokerMail), obj1.Decode(UserId), obj1.Decode(LoginFlag), obj1.Decode(FromDate), obj1.Decode(ToDate), obj1.Decode(StmtFlag))
                    ' Same table-count rule as above: the status row sits in table 0, and fewer
                    ' than two tables counts as a failure.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed admin or device check returns the validation DataSet, and
                    ' getElssReport is not reached.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' As in SaveNctBankCorrection, ex.Message is carried into the Code0115 reply. The
            ' inner Try stops a failing RES insert, for example when dsreq has no row, from
            ' replacing that reply.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    ''' <summary>
    ''' Pan and BankAcnoifsccode are decoded and passed unchanged to obj.getEmailMobile with the
    ''' request serial. The single BankAcnoifsccode value is not split or checked here.
    ''' </summary>
    Public Function GetEmailMobile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal BankAcnoifsccode As String) As String Implements ISmartService.GetEmailMobile
        Try
            Dim reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, BankAcnoifsccode}
            Dim reqname = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, BankAcnoifsccode"
            methodname = "GetEmailMobile"
            responsestring = Preparereqrespstring(methodname, reqparam, reqname)
            ' The REQ row comes before validation, so a rejected lookup is still logged with a
            ' serial.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqname)
                ' The pass test is the same "500"/"Sucess" pair used by the other methods.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    encDataset = obj.getEmailMobile(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Pan), obj1.Decode(BankAcnoifsccode))
                    ' Two or more tables are needed for the Error_Code test. One table leads to
                    ' the "N" reply below.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0).Item("EncryptionFlag").ToString()
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only this branch logs "Y" and skips WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The reply here is the validation DataSet, so the client sees why the admin
                    ' or device check failed.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception, including a missing column or row in the DataSets above, ends here
            ' and becomes the Code0115 reply.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    ''' <summary>
    ''' Returns alternative-fund user details for a user id and login mode. The flow matches the
    ''' other methods.
    ''' </summary>
    Public Function GetAIFUserInfo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal LoginMode As String) As String Implements ISmartService.GetAIFUserInfo
        Try
            Dim reqparam = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, LoginMode}
            Dim reqname = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, LoginMode"
            methodname = "GetAIFUserInfo"
            responsestring = Preparereqrespstring(methodname, reqparam, reqname)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet = Checkvalidadmin_imei(reqparam, reqname)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' UserId and LoginMode are decoded and passed with the request serial to
                    ' obj.getAIFUserDetails.
                    encDataset = obj.getAIFUserDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(LoginMode))
                    ' Unlike the other three methods, this one never reads EncryptionFlag. Its
                    ' status row therefore needs only an Error_Code column.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero Error_Code marks the response row "N" and also sends the
                            ' reply to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Fewer than two tables gives an "N" row and a WriteLog call whatever the
                        ' first table holds.
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    ' An admin or device rejection is logged with "N", as in the other methods.
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' As in the other methods, a response row is inserted on an exception and WriteLog is
            ' called.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' WriteLog gets the new response row's serial and methodname.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The Code0115 reply is returned whether or not the RES insert and WriteLog above
            ' succeeded.
            Return response
        End Try
    End Function

End Class
