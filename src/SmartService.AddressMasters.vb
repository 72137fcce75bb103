' Serves bank, country, state, city-by-state and NAV reference data to a client as JSON strings.
' Each operation runs the same pipeline: it pairs its raw arguments with a list of their names,
' builds a request string, and logs it as a request. It then checks the admin credentials and
' device identifier, calls a data-layer lookup, and serializes the DataSet it gets back. The
' KMR_Slno serial, read from the first row of the request-log result, keys the lookup and ties
' every response log entry to that request. The methods share class fields (methodname,
' responsestring, dsreq, encDataset, respDataset, serialize, response) and set them afresh within
' each call.
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Data
Partial Public Class SmartService
    Implements ISmartService
    ''' <summary>
    ''' Returns the bank list as JSON using only the six arguments that every operation here takes.
    ''' </summary>
    Public Function GetBanks_Taltevia(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String) As String Implements ISmartService.GetBanks_Taltevia
        Try
            ' The values are kept in the same order as the names in params, six of each here, and
            ' both go together to Preparereqrespstring and Checkvalidadmin_imei, so an added
            ' argument has to be added to both in step.
            Dim strarr As String() = {adminusername, adminpassword, imei, os, apkver, Customfund}
            Dim params As String = "adminusername, adminpassword, imei, os, apkver,Customfund"
            ' methodname is set before anything is logged, so the WriteLog calls in every later
            ' branch, the exception handler included, record this operation's name.
            methodname = "GetBanks_Taltevia"
            responsestring = Preparereqrespstring(methodname, strarr, params)
            ' The request is logged with flag Y before validation, so even a rejected call leaves
            ' a REQ entry; the first row of the returned dsreq supplies the KMR_Slno serial that
            ' every later step reads.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' The validator receives the raw arguments and their names, and its DataSet
                ' carries the status checked below.
                Dim dschk As DataSet = Checkvalidadmin_imei(strarr, params)
                ' Success from the validator is exactly Error_Code 500 together with Error_Message
                ' Sucess, compared as strings; And evaluates both sides. Any other pair, for
                ' example 500 with a different message, takes the rejection branch further down.
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' getbanks is passed only the request serial, so the bank list does not depend
                    ' on any of the caller's arguments.
                    encDataset = obj.getbanks(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString())
                    ' More than one table is treated as a result that carries data. For example,
                    ' three tables with Error_Code 0 in the first row take the success path, while
                    ' a single table goes to the Else branch and is logged as a failure whatever
                    ' code it holds.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            ' ToDictionary converts the whole DataSet, status table included, so
                            ' the JavaScriptSerializer emits every table in one JSON string.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A success is logged as RES with flag Y under the request serial, and
                            ' unlike every other branch it is not passed to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero code from the lookup is still sent to the client as
                            ' ordinary data; only the log flag N and the extra WriteLog call mark
                            ' it as a failure.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog is given the serial of the new response entry rather than
                            ' the request's, along with the reply, the current time, the method
                            ' name and the original request string.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' The single-table result is returned unchanged, so the client sees
                        ' whatever status the lookup put into it.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' On rejection the validator's own DataSet is serialized, so the client
                    ' receives its code and message, and no lookup runs.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes error code 115 carrying the exception message. It is
            ' serialized the same way as a normal reply, so the client always receives JSON.
            ' Logging here reads dsreq, so it happens only when the request was already logged.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' This method returns the cities for one state. It follows the same flow as GetBanks_Taltevia
    ''' but takes an extra state argument.
    ''' </summary>
    Public Function Getcitybtstate_Taltevia(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String, ByVal state As String) As String Implements ISmartService.Getcitybtstate_Taltevia
        Try
            ' state is the seventh value and the seventh name, so the request log and the
            ' validator see it alongside the credentials.
            Dim strarr As String() = {adminusername, adminpassword, imei, os, apkver, Customfund, state}
            Dim params As String = "adminusername, adminpassword, imei, os, apkver,Customfund,state"
            methodname = "Getcitybtstate_Taltevia"
            responsestring = Preparereqrespstring(methodname, strarr, params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(strarr, params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only state passes through obj1.Decode before the lookup; the log and the
                    ' validator work on the value as the client sent it.
                    encDataset = obj.getcitiesbystate(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(state))
                    If encDataset.Tables.Count > 1 Then
                        ' The same three-way outcome as the bank list applies: a code of 0 with
                        ' more than one table is a success, and anything else is returned but
                        ' logged with flag N.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' Failures are recorded twice, once in the response log through
                            ' SmartService_InserLogRequest and once through WriteLog.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' A failed credential or device check returns here before getcitiesbystate
                    ' runs, so state is never decoded on this path.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' The handler builds a new reply, overwriting any response assigned earlier in the Try
            ' block.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns the country list; apart from the lookup call and the method name its body matches
    ''' GetBanks_Taltevia line for line, so a change to the shared flow has to be repeated in each
    ''' operation.
    ''' </summary>
    Public Function GetCountries(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String) As String Implements ISmartService.GetCountries
        Try
            Dim strarr As String() = {adminusername, adminpassword, imei, os, apkver, Customfund}
            Dim params As String = "adminusername, adminpassword, imei, os, apkver,Customfund"
            methodname = "GetCountries"
            responsestring = Preparereqrespstring(methodname, strarr, params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(strarr, params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' getCountries, like getbanks, is keyed only by the request serial.
                    encDataset = obj.getCountries(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString())
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success entry reuses the request serial from dsreq, linking the
                            ' request and its reply in the log.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' A one-table result reaches the client as is but is flagged N in the log.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The client gets the validator's DataSet here, not a lookup result.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Exceptions from validation, from the lookup or from serialization all end here with
            ' code 0115.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' This method returns the state list with the same flow.
    ''' </summary>
    Public Function GetStates(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String) As String Implements ISmartService.GetStates
        Try
            Dim strarr As String() = {adminusername, adminpassword, imei, os, apkver, Customfund}
            Dim params As String = "adminusername, adminpassword, imei, os, apkver,Customfund"
            ' This name is what WriteLog records for every failure of this operation.
            methodname = "GetStates"
            responsestring = Preparereqrespstring(methodname, strarr, params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(strarr, params)
                ' The validator sees six values here, the same set as for banks and countries.
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' obj.GetStates is the data-layer method of the same name, not a recursive
                    ' call to this operation.
                    encDataset = obj.GetStates(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString())
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Flag Y marks a successful reply in the response log.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The rejection reply is the validator's DataSet serialized the same way as
                    ' lookup data.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' GetErrorcode builds a DataSet from code 0115 and the exception text, which then goes
            ' through the same ToDictionary conversion.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns NAV data narrowed by fund, scheme, plan, transaction type and investor category; in
    ''' this operation the fund argument is named fund rather than Customfund.
    ''' </summary>
    Public Function GetNavData(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal scheme As String, ByVal Plan As String, ByVal Trtype As String, ByVal InvestorCategory As String) As String Implements ISmartService.GetNavData
        Try
            ' Ten values match the ten names in params: the five common arguments first, then the
            ' five filters in their parameter order.
            Dim strarr As String() = {adminusername, adminpassword, imei, os, apkver, fund, scheme, Plan, Trtype, InvestorCategory}
            Dim params As String = "adminusername, adminpassword, imei, os, apkver,fund,scheme,Plan,Trtype,InvestorCategory"
            methodname = "GetNavData"
            ' The request string is built from all ten raw arguments, so the log records the
            ' filters undecoded.
            responsestring = Preparereqrespstring(methodname, strarr, params)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet = Checkvalidadmin_imei(strarr, params)
                If dschk.Tables(0).Rows(0)("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Each of the five filters is decoded with obj1.Decode and passed in the same
                    ' order as the parameter list, after the request serial; the credentials,
                    ' imei, os and apkver never reach GetNAVData.
                    encDataset = obj.GetNAVData(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(scheme), obj1.Decode(Plan), obj1.Decode(Trtype), obj1.Decode(InvestorCategory))
                    ' A NAV result with a single table is treated as a failure in the log even
                    ' when its code is 0.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The failed NAV reply is logged with flag N against the request
                            ' serial before being returned.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The validator's result is returned, so a bad credential or device never
                    ' causes the filters to be decoded.
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Errors raised by obj1.Decode on any filter also land here and are reported with code
            ' 0115.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
