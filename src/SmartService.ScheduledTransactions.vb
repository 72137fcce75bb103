' Implements four ISmartService operations that share one request pipeline. Each call is recorded
' in a request log, the admin credentials and device fields are checked with Checkvalidadmin_imei,
' the arguments are passed through obj1.Decode and forwarded to a matching method on obj, and the
' resulting DataSet is returned serialized to JSON. The KMR_Slno of the request-log row links the
' steps: it is the first argument to the backend call and is reused when the response is logged.
' Validation failures, non-zero backend status, single-table results and exceptions are all logged
' with flag N and also passed to WriteLog, while success is logged with flag Y only. The methods
' assign shared variables such as methodname, responsestring, dsreq, encDataset and response
' rather than declaring locals.
Imports System.ServiceModel.Channels
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml.Serialization
Imports System.Net.Mail
Imports System.Web.UI.DataVisualization.Charting
Imports System.Math
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System

Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Forwards the fund, pan, pswd, myIp, pagetype, emailid and date range to
    ''' obj.NetWorthPortfolio after decoding each one, while the first five arguments go to
    ''' validation as received; the status checks and logging are the same sequence the other three
    ''' methods follow.
    ''' </summary>
    Public Function Ktrack_NetWorthPortfolio(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, funds As String, pan As String, pswd As String, myIp As String, pagetype As String, emailid As String, fromdate As String, todate As String) As String Implements ISmartService.Ktrack_NetWorthPortfolio
        Try
            ' The values and the comma-separated names are listed in the same order, and both are
            ' handed to Preparereqrespstring and Checkvalidadmin_imei, so a new parameter has to
            ' be added to both in the same position.
            Dim latestparam() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, funds, pan, pswd, myIp, pagetype, emailid, fromdate, todate}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, funds, pan, pswd, myIp, pagetype, emailid, fromdate, todate"
            methodname = "Ktrack_NetWorthPortfolio"
            responsestring = Preparereqrespstring(methodname, latestparam, paramnames)
            ' The request is logged before validation so that every call, valid or not, gets a
            ' KMR_Slno; that serial is later passed to the backend and used to tie the response
            ' log row to this request.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' If Preparereqrespstring returns an empty string, none of the branches below run and
            ' the function reaches its end without a Return, so the caller receives Nothing rather
            ' than JSON.
            If responsestring <> "" Then
                Dim validatedata = Checkvalidadmin_imei(latestparam, paramnames)
                ' Validation passes only when Error_Code is the string 500 and Error_Message is
                ' exactly Sucess; VB's And evaluates both sides, so both columns are read even
                ' when the code already differs. Any other pair sends the validation DataSet
                ' itself back as the response.
                If validatedata.Tables(0).Rows(0)("Error_Code").ToString = "500" And validatedata.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.NetWorthPortfolio(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(funds), obj1.Decode(pan), obj1.Decode(pswd), obj1.Decode(myIp), obj1.Decode(pagetype), obj1.Decode(emailid), obj1.Decode(fromdate), obj1.Decode(todate))
                    ' Success needs more than one table, the first holding the status row. A
                    ' result with only one table, even one whose Error_Code is 0, takes the Else
                    ' branch below and is logged with flag N.
                    If encDataset.Tables.Count > 1 Then
                        ' The status is read from the first row of the first table; an empty
                        ' status table makes this throw, and the Catch block answers instead.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' The whole DataSet, status table included, goes through ToDictionary
                            ' into the JSON, so the client receives Error_Code alongside the data.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success path logs the response with flag Y and does not call
                            ' WriteLog, which every failure path does.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            ' This condition is the exact complement of the If above, so one of
                            ' the two branches always runs when there is more than one table.
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog takes the serial from respDataset, the row returned by the
                            ' response insert just above, not from dsreq.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The client gets the validation DataSet serialized in the same way as a
                    ' backend result, so the backend call above is never made for a rejected
                    ' request.
                    response = serialize.Serialize(ToDictionary(validatedata))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception inside the Try, including a missing table or row when indexing, is
            ' turned into an error DataSet built from Errorcode.Code0115 and the exception
            ' message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' This line reads dsreq, so it logs only when the request-log insert returned a row.
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The error JSON is returned whether or not the logging above succeeded.
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes only the decoded UserId to obj.Frequent_mailback_request; everything else follows the
    ''' same sequence as Ktrack_NetWorthPortfolio.
    ''' </summary>
    Public Function ktrack_frequent_mailback_request(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, UserId As String) As String Implements ISmartService.ktrack_frequent_mailback_request
        Try
            Dim latestparam() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId"
            methodname = "ktrack_frequent_mailback_request"
            responsestring = Preparereqrespstring(methodname, latestparam, paramnames)
            ' The response-log calls further down read KMR_Slno from this result, so this insert
            ' has to run before the backend call and before any of them.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim validatedata = Checkvalidadmin_imei(latestparam, paramnames)
                If validatedata.Tables(0).Rows(0)("Error_Code").ToString = "500" And validatedata.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' KMR_Slno from the request log is the first argument, so the backend receives
                    ' the same serial that will tag the response row.
                    encDataset = obj.Frequent_mailback_request(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId))
                    ' Example: two tables with Error_Code 0 in the first row return JSON logged
                    ' with flag Y; two tables with Error_Code 1 return the same shape of JSON but
                    ' are logged with N and written by WriteLog.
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
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validation result, not a backend result, becomes the response here, and
                    ' it carries whatever Error_Code and Error_Message the check produced.
                    response = serialize.Serialize(ToDictionary(validatedata))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the exception came from the request-log insert itself, dsreq has no usable
                ' row here and the inner Catch drops the logging.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Fetches the schedule for one decoded UserId through obj.Ktrack_ScheduledTransactions, which
    ''' shares this method's name but takes the request serial in place of the admin and device
    ''' fields.
    ''' </summary>
    Public Function Ktrack_ScheduledTransactions(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, UserId As String) As String Implements ISmartService.Ktrack_ScheduledTransactions
        Try
            Dim latestparam() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId"
            methodname = "Ktrack_ScheduledTransactions"
            responsestring = Preparereqrespstring(methodname, latestparam, paramnames)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' Validation receives the raw argument array, while the backend call below gets
                ' values passed through obj1.Decode.
                Dim validatedata = Checkvalidadmin_imei(latestparam, paramnames)
                If validatedata.Tables(0).Rows(0)("Error_Code").ToString = "500" And validatedata.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.Ktrack_ScheduledTransactions(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId))
                    ' Fewer than two tables means the status row came back without data, and that
                    ' is handled as a failure even if its Error_Code is 0.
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
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Failure rows are tied to the request by the same KMR_Slno, with flag N
                        ' marking them as unsuccessful.
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(validatedata))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' The same serial from dsreq is reused here, so an exception raised before dsreq
                ' was filled leaves nothing to log and falls into the inner Catch.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Passes a scheduled-transaction change to obj.Ktrack_UpdateScheduledTransactions, with each
    ''' of the twelve values after APKVer decoded and sent positionally.
    ''' </summary>
    Public Function Ktrack_UpdateScheduledTransactions(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, UserId As String, Fund As String, Ihno As String, Amount As String, PayMode As String, Frequency As String, CycleDay As String, Inst_Paymode As String, STPSWP_type As String, SipSrtDt As String, SipEnddt As String, NoOfInstallments As String) As String Implements ISmartService.Ktrack_UpdateScheduledTransactions
        Try
            ' Seventeen values, the most in this file; the array and the paramnames list are kept
            ' in matching positions.
            Dim latestparam() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, UserId, Fund, Ihno, Amount, PayMode, Frequency, CycleDay, Inst_Paymode, STPSWP_type, SipSrtDt, SipEnddt, NoOfInstallments}
            Dim paramnames As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, UserId,  Fund, Ihno, Amount, PayMode, Frequency, CycleDay, Inst_Paymode, STPSWP_type, SipSrtDt, SipEnddt, NoOfInstallments"
            methodname = "Ktrack_UpdateScheduledTransactions"
            ' methodname is set just before this call so that the request string and every later
            ' WriteLog entry carry this operation's name.
            responsestring = Preparereqrespstring(methodname, latestparam, paramnames)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim validatedata = Checkvalidadmin_imei(latestparam, paramnames)
                If validatedata.Tables(0).Rows(0)("Error_Code").ToString = "500" And validatedata.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The twelve arguments after the serial are decoded one by one in the order of
                    ' the parameter list; no value is parsed or range-checked here, so amounts,
                    ' dates and counts reach the backend as whatever obj1.Decode returns.
                    encDataset = obj.Ktrack_UpdateScheduledTransactions(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(UserId), obj1.Decode(Fund), obj1.Decode(Ihno), obj1.Decode(Amount), obj1.Decode(PayMode), obj1.Decode(Frequency), obj1.Decode(CycleDay), obj1.Decode(Inst_Paymode), obj1.Decode(STPSWP_type), obj1.Decode(SipSrtDt), obj1.Decode(SipEnddt), obj1.Decode(NoOfInstallments))
                    If encDataset.Tables.Count > 1 Then
                        ' On Error_Code 0 the update's result tables are returned and logged with
                        ' flag Y.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' A single-table result is serialized as it stands, so the client still
                        ' sees the status row even though the call is recorded as failed.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed validation means the update call above is never made and nothing is
                    ' changed by this request.
                    response = serialize.Serialize(ToDictionary(validatedata))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The message of the caught exception goes into the error response, so the client sees
            ' the exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The error JSON is returned even when the inner logging fails.
            Return response
        End Try
    End Function
End Class
