' The code serves three operations (an exit load calculation per fund, an investor search and an
' email association lookup) through one shared pipeline. Each builds a request string from its raw
' parameters, logs it as a "REQ" row and keeps the returned KMR_Slno as the key for the exchange.
' It then validates the admin credentials and device through Checkvalidadmin_imei, decodes the
' business parameters with obj1.Decode, calls a data-layer method on obj and serializes the
' resulting DataSet to JSON through ToDictionary. The outcome is logged as "RES" against the same
' serial, flagged "Y" on success or "N" otherwise, and failures also go to WriteLog. Working state
' lives in class-level fields such as methodname, responsestring, dsreq, encDataset and response,
' so each call overwrites what the previous call left there.
Imports System.Web.Services
Imports Newtonsoft.Json
Imports System.Data
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Script.Serialization
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Returns a JSON string in every handled case. On success it is the serialized data-layer
    ''' result; on a rejected login it is the validation result; on an exception it is a Code0115
    ''' error carrying the exception message.
    ''' </summary>
    Public Function ExitLoadCalculator_FundLevel(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Units As String, ByVal Amount As String, ByVal Trdt As String, ByVal Trtype As String) As String Implements ISmartService.ExitLoadCalculator_FundLevel

        Try
            ' Only these seven values are logged and validated; Scheme, Plan, Units, Amount, Trdt
            ' and Trtype reach the data layer alone. The name list is passed alongside the array
            ' and follows the same order.
            Dim strparameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Acno}
            Dim parameterorder As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund,Acno"
            methodname = "ExitLoadCalculator_FundLevel"
            responsestring = Preparereqrespstring(methodname, strparameters, parameterorder)
            ' The request row is written before any validation, so rejected calls are still
            ' recorded, and its KMR_Slno links every later response log entry to this request.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(strparameters, parameterorder)
                ' Access is granted only when both checks match exactly: code "500" together with
                ' the message spelled "Sucess"; any other pair takes the rejection branch and
                ' returns the validation DataSet itself.
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' Credentials go to validation as received, but the business values are
                    ' decoded first; Units, Amount and Trdt stay strings all the way to the data
                    ' layer.
                    encDataset = obj.exitLoadCalc_allfund(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(Acno), obj1.Decode(Units), obj1.Decode(Amount), obj1.Decode(Trdt), obj1.Decode(Trtype))
                    ' A result with a single table is treated as a failure even if its first row
                    ' reports code "0". For example, one table yields an "N" log and a WriteLog
                    ' entry, while two tables with Error_Code "0" yield "Y". A first table without
                    ' rows throws and lands in the Catch.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The success path records only the "Y" response row and writes
                            ' nothing through WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Every exception, wherever it arises, maps to the same Code0115 response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the failure came before or during the request log, dsreq holds no usable row,
                ' and reading KMR_Slno here throws into the inner Catch.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


#Region "Investor Search"
    ''' <summary>
    ''' Follows the same sequence as the exit load method, but passes the decoded search criteria
    ''' together with customfund and InvDistFlag to obj.InvestorSearch.
    ''' </summary>
    Public Function InvestorSearch(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Name As String, ByVal Folio As String, ByVal Pan As String, ByVal Mobile As String, ByVal Email As String, Uid As String, ByVal Agent As String, ByVal customfund As String, ByVal InvDistFlag As String) As String Implements ISmartService.InvestorSearch
        Try
            ' All fifteen parameters are logged and validated here, unlike the exit load method,
            ' which sends only seven.
            Dim strparameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Name, Folio, Pan, Mobile, Email, Uid, Agent, customfund, InvDistFlag}
            Dim parameterorder As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Name, Folio, Pan, Mobile, Email, Uid, Agent, customfund, InvDistFlag"

            methodname = "InvestorSearch"
            responsestring = Preparereqrespstring(methodname, strparameters, parameterorder)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim ds As DataSet = Checkvalidadmin_imei(strparameters, parameterorder)
                If ds.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And ds.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    ' The request serial comes first, followed by the ten decoded values in the
                    ' same order as the method's own parameters.
                    encDataset = obj.InvestorSearch(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Name), obj1.Decode(Folio), obj1.Decode(Pan), obj1.Decode(Mobile), obj1.Decode(Email), obj1.Decode(Uid), obj1.Decode(Agent), obj1.Decode(customfund), obj1.Decode(InvDistFlag))
                    If encDataset.Tables.Count > 1 Then
                        ' Success again requires both a second table and Error_Code "0" in the
                        ' first row of the first table.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' The message text of the caught exception is placed into the returned error JSON.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#Region "GetEmailAssociation"
    ''' <summary>
    ''' Checks an email against a user id through obj.fnEmailAssociate. It keeps the request log
    ''' result in its own local DataSet rather than the shared dsreq field, while still using the
    ''' shared response fields.
    ''' </summary>
    Public Function Getemailassociate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal userid As String, ByVal email As String) As String Implements ISmartService.Getemailassociate
        Dim requestid As String = String.Empty
        Dim strresponse As String = String.Empty
        Dim ds As New DataSet
        Try
            Dim strparameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, userid, email}
            Dim parameterorder As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, userid, email"
            methodname = "Getemailassociate"
            responsestring = Preparereqrespstring(methodname, strparameters, parameterorder)
            ' From this point, ds holds the request log row whose KMR_Slno keys the data-layer
            ' call and every response log entry below.
            ds = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If (responsestring <> "") Then
                Dim dt As DataSet = Checkvalidadmin_imei(strparameters, parameterorder)
                ' The validation result is named dt here, and on rejection dt is what gets
                ' serialized back to the caller.
                If dt.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dt.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.fnEmailAssociate(ds.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(userid), obj1.Decode(email))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dt))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' ds starts as an empty DataSet, so a failure before the request log leaves it
                ' without tables, and this read throws into the inner Catch.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, ds.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


#End Region

End Class
