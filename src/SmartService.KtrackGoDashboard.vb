' Exposes four service operations that share one request pipeline: validate the caller, call a
' business method, and return the result as JSON. Each operation builds an array of its raw
' arguments with a matching name list, turns them into a request string, and logs that request
' before doing anything else. The Error_Code and Error_Message of the first row of the
' Checkvalidadmin_imei result decide whether obj's business method is called, and only the
' business arguments go through obj1.Decode first. Every outcome, including exceptions, is
' serialized through ToDictionary and JavaScriptSerializer and then logged as a response row, with
' WriteLog added on failure paths. The methods keep methodname, responsestring, dsreq,
' respDataset, encDataset, serialize and response in instance members, so these values carry over
' between calls on the same instance.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports Microsoft.Reporting.WebForms
Imports System.Linq

Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports PrisavoDataMasking
Imports BL_MyInvestor
Imports System.Web.UI
Imports System.ServiceModel
Imports System.ServiceModel.Channels


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Validates the admin and device credentials, then runs the PAN, folio and bank lookup through
    ''' obj.validateuserbyPanFolioBank. The result is the serialized business DataSet, the
    ''' serialized validation DataSet, or a Code0115 error built from the exception message. If
    ''' Preparereqrespstring returns an empty string, no branch returns, so the caller gets Nothing
    ''' and no response row is written.
    ''' </summary>
    Public Function ValidateuserbyPANFOLIOBANK(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal Fund As String, ByVal Folio As String, ByVal Bank As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal UserId As String) As String Implements ISmartService.ValidateuserbyPANFOLIOBANK
        Try

            'create a string array
            Dim str() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, Fund, Folio, Bank, CustomFund, ModuleName, UserId}
            ' The names are listed in the same order as the values in str, so a parameter added to
            ' one must be added to the other at the same position.
            Dim strparaname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, Fund, Folio, Bank, CustomFund, ModuleName, UserId"

            ' Here str Array is passed to the preparereqrespstring Function along with the currect mwthod name
            Me.methodname = "ValidateuserbyPANFOLIOBANK"
            ' The result is kept in a member because every later response log and WriteLog call
            ' reuses it as the logged request text, even on the exception path.
            Me.responsestring = Preparereqrespstring(methodname, str, strparaname)

            ' Writes the request row ("REQ", flag "Y") before validation. Fundparam is a class
            ' member that is not set in this method. The KMR_Slno in the first row of the returned
            ' set is the key that ties the business call and every response row to this request.
            Me.dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            ' An empty request string skips validation, the business call and all response
            ' logging.
            If responsestring <> "" Then

                ' The validator gets the raw, undecoded values. Its first table must have at least
                ' one row, otherwise the row lookup below throws and control moves to the Catch.
                Dim ds As DataSet = Checkvalidadmin_imei(str, strparaname)
                ' Both checks must match exactly, including the spelling "Sucess". For example,
                ' Error_Code "500" with any other message takes the Else branch and returns the
                ' validation result. And evaluates both sides, so both columns must exist.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' Only the business arguments are decoded here. The credential and device
                    ' fields are used only for validation, and the request's KMR_Slno goes first.
                    encDataset = obj.validateuserbyPanFolioBank(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Pan), obj1.Decode(Fund), obj1.Decode(Folio), obj1.Decode(Bank), obj1.Decode(CustomFund), obj1.Decode(ModuleName), obj1.Decode(UserId))

                    ' Success needs at least two tables. A DataSet with one table takes the Else
                    ' branch and is logged as a failure, even if its Error_Code is "0".
                    If encDataset.Tables.Count > 1 Then

                        ' The status is read from the first row of the first table, so the later
                        ' tables carry the payload that gets serialized with it.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A success is logged with flag "Y" and gets no WriteLog entry. Only
                            ' the failure paths below also call WriteLog.
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog is keyed by the KMR_Slno of the response row just written,
                            ' not the request row.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        ' The business DataSet is returned as is, so the caller gets whatever
                        ' status its single table holds.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))

                        Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The validation DataSet itself is serialized, so the caller sees the
                    ' validator's Error_Code and Error_Message instead of business data.
                    response = serialize.Serialize(ToDictionary(ds))

                    Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer
            ' Any exception in the steps above, such as a missing table, row or column, becomes a
            ' Code0115 error that carries the exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' Logging is tried separately because dsreq may not hold this request's row if the
            ' failure happened before or during the request insert.
            Try
                Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The error JSON is returned whether or not the logging above succeeded.
            Return response
        End Try

    End Function

    ''' <summary>
    ''' Returns the dashboard data for a frequency and user, following the same validate, call,
    ''' serialize and log steps. Only Frequency and UserId are decoded for obj.Dashboard_Krackgo.
    ''' </summary>
    Public Function Dashboard_Krackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Frequency As String, ByVal UserId As String) As String Implements ISmartService.Dashboard_Krackgo
        Try

            'create a string array
            Dim str() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Frequency, UserId}
            ' The seven names line up one to one with the seven values in str.
            Dim strparaname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Frequency, UserId"

            ' Here str Array is passed to the preparereqrespstring Function along with the currect mwthod name
            Me.methodname = "Dashboard_Krackgo"
            ' methodname is set first because Preparereqrespstring receives it and the log calls
            ' later read the same member.
            Me.responsestring = Preparereqrespstring(methodname, str, strparaname)

            ' The request is logged before validation, so a rejected caller still leaves a request
            ' row.
            Me.dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            If responsestring <> "" Then

                Dim ds As DataSet = Checkvalidadmin_imei(str, strparaname)
                ' Anything other than "500" together with "Sucess" is a rejection, and the
                ' validation set is returned as the response.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then


                    ' The request's KMR_Slno is passed as the first argument, then the two decoded
                    ' values.
                    encDataset = obj.Dashboard_Krackgo(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Frequency), obj1.Decode(UserId))

                    ' A result with one table or none never reaches the Error_Code check and goes
                    ' to the failure branch.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' This branch writes the only "Y" response row. It does not call
                            ' WriteLog.
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' A non-zero Error_Code is logged to both the response table and
                            ' WriteLog before the set is returned.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))

                        Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        ' Rows are read from respDataset, so the response insert must return at
                        ' least one row, or the Catch runs and logs again.
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The rejection is serialized from the validator's own result.
                    response = serialize.Serialize(ToDictionary(ds))

                    Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer
            ' The exception message is embedded in the returned error JSON.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            Try
                ' If this logging fails, the failure is swallowed so that the error JSON below is
                ' still sent.
                Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' A dashboard variant that also takes fund, transaction date, branch, request id and request
    ''' source. All six business values are decoded and passed after KMR_Slno, in the order
    ''' obj.Dashboard_Krackgo_new expects.
    ''' </summary>
    Public Function Dashboard_Krackgo_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal trdate As String, ByVal branch As String, ByVal requid As String, ByVal reqsource As String, ByVal Frequency As String) As String Implements ISmartService.Dashboard_Krackgo_New
        Try

            'create a string array
            Dim str() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, trdate, branch, requid, reqsource, Frequency}
            ' The eleven names follow the positions of the eleven values in str.
            Dim strparaname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, trdate, branch, requid, reqsource, Frequency"

            ' Here str Array is passed to the preparereqrespstring Function along with the currect mwthod name
            Me.methodname = "Dashboard_Krackgo_New"
            Me.responsestring = Preparereqrespstring(methodname, str, strparaname)

            ' The request row is written with flag "Y". Its outcome is recorded only in the later
            ' response row.
            Me.dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            If responsestring <> "" Then

                Dim ds As DataSet = Checkvalidadmin_imei(str, strparaname)
                ' Validation is the same as in the other operations: "500" plus "Sucess" lets the
                ' business call run.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then


                    ' The decoded values are passed in the order fund, trdate, branch, requid,
                    ' reqsource, Frequency, which differs from the order of the method's own
                    ' parameters.
                    encDataset = obj.Dashboard_Krackgo_new(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(fund), obj1.Decode(trdate), obj1.Decode(branch), obj1.Decode(requid), obj1.Decode(reqsource), obj1.Decode(Frequency))

                    ' At least two tables are needed to check Error_Code. Fewer tables are treated
                    ' as a failure.
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A zero Error_Code is logged as a success and returned without
                            ' WriteLog.
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A non-zero status is logged with "N" and also written through
                            ' WriteLog.
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        ' A single-table result is serialized and returned without checking its
                        ' status.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))

                        ' This response row is logged with flag "N", and the WriteLog below uses
                        ' the same serialized text.
                        Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", response, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                        Return response

                    End If

                Else

                    ' The rejection from the validator is returned to the caller as its serialized
                    ' DataSet.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))

                    Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer
            ' An error thrown anywhere above is returned as a Code0115 error with the exception
            ' message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            Try
                ' The logging here may itself fail if dsreq or respDataset has no row. The empty
                ' Catch keeps the response below from being lost.
                Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Computes cost for a fund, account number and date through obj.ComputeCost_Acl_Ktrackgo,
    ''' after the same credential check. Fund, Acno and DateVal are decoded, and the outcome is
    ''' logged the same way as the other operations.
    ''' </summary>
    Public Function ComputeCost_Acl_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal DateVal As String) As String Implements ISmartService.ComputeCost_Acl_Ktrackgo
        Try

            'create a string array
            Dim str() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, DateVal}
            ' The eight names match the eight values in str, in the same order.
            Dim strparaname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno, DateVal"

            ' Here str Array is passed to the preparereqrespstring Function along with the currect mwthod name
            Me.methodname = "ComputeCost_Acl_Ktrackgo"
            ' The request string built here is reused in every response log call below.
            Me.responsestring = Preparereqrespstring(methodname, str, strparaname)

            ' The request is logged before validation, and its KMR_Slno links the later rows to
            ' it.
            Me.dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            If responsestring <> "" Then

                Dim ds As DataSet = Checkvalidadmin_imei(str, strparaname)
                ' Only the exact pair "500" and "Sucess" continues to the cost computation.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then


                    ' KMR_Slno is passed first, then the decoded fund, account and date.
                    encDataset = obj.ComputeCost_Acl_Ktrackgo(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Acno), obj1.Decode(DateVal))

                    ' A cost result is treated as a success only if it has two or more tables and
                    ' the first table's Error_Code is "0".
                    If encDataset.Tables.Count > 1 Then

                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success writes a "Y" response row only.
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' Failure statuses are also written to WriteLog with the current time
                            ' and method name.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))

                        Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        ' This path is logged as a failure whatever the single table contains.
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The validator's result goes back to the caller unchanged, apart from
                    ' serialization.
                    response = serialize.Serialize(ToDictionary(ds))

                    Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer
            ' Any exception becomes the Code0115 error response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            Try
                ' Failed logging is ignored so that the error JSON can still be returned.
                Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now().ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The serialized error is always returned from the Catch, even if the inner logging
            ' threw.
            Return response
        End Try
    End Function

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
