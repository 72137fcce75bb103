' Two service operations return scheme master data as JSON, and both follow the same steps. Each
' packs its raw arguments into an array and builds a request string with Preparereqrespstring. It
' logs that string as a REQ row and validates the caller with Checkvalidadmin_imei. It then
' decodes its arguments through obj1.Decode and calls a data method on obj. The resulting DataSet
' goes through ToDictionary and JavaScriptSerializer, and the reply is logged against the request
' row's KMR_Slno, with WriteLog added on every non-success path. State such as methodname,
' responsestring, dsreq, encDataset, respDataset and response lives in class members, not locals,
' so each call overwrites what the previous call left there.
Imports DotNetIntegrationKit
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Net.Mail
Imports System.Web.Script.Serialization
Imports System.Data
Imports System.Security.Cryptography
Imports System.Xml.Serialization


Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns scheme data for a switch. divflag is decoded and passed to the data call but is not
    ''' in the logged and validated array, so it never appears in the request string.
    ''' </summary>
    Public Function GetOtherSchemesSwitch(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, category As String, fundCode As String, acno As String, trantype As String, schtype As String, divflag As String, Field As String, Scheme As String, Plan As String, opt As String) As String Implements ISmartService.GetOtherSchemesSwitch
        Try
            ' Fourteen slots, indexes 0 to 13. Their order must stay in step with the name list
            ' below, because Preparereqrespstring and Checkvalidadmin_imei both receive the array
            ' and the names together.
            Dim responseparam(13) As String
            responseparam(0) = Adminusername
            responseparam(1) = Adminpassword
            responseparam(2) = IMEI
            responseparam(3) = OS
            responseparam(4) = APKVer
            responseparam(5) = category
            responseparam(6) = fundCode
            responseparam(7) = acno
            responseparam(8) = trantype
            responseparam(9) = schtype
            responseparam(10) = Field
            responseparam(11) = Scheme
            responseparam(12) = Plan
            responseparam(13) = opt
            Dim responseparamname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, category, fundCode, acno, trantype, schtype, Field, Scheme, Plan, opt"
            methodname = "GetOtherSchemesSwitch"
            ' When this comes back empty, the whole If block is skipped and the function ends
            ' without a Return, so the caller gets Nothing after only the REQ row is written.
            responsestring = Preparereqrespstring(methodname, responseparam, responseparamname)
            ' The request is logged before validation with status Y. Every later response row is
            ' tied back to it through dsreq's KMR_Slno.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet
                dschk = Checkvalidadmin_imei(responseparam, responseparamname)
                ' Validation passes only when the code is "500" and the message is exactly
                ' "Sucess" as spelled here. For example, code "500" with message "Success" fails
                ' the test and falls to the rejection branch. Because And is used rather than
                ' AndAlso, both columns are always read.
                If dschk.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' Logging and validation use the arguments as received, and only this data
                    ' call gets the decoded values.
                    encDataset = obj.getOtherSchemesSwitch(obj1.Decode(category), obj1.Decode(fundCode), obj1.Decode(acno), obj1.Decode(trantype), obj1.Decode(schtype), obj1.Decode(divflag), obj1.Decode(Field), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(opt))
                    ' A successful result must carry more than one table, with the status row in
                    ' table 0. A one-table result is treated as a failure and returned as it
                    ' stands.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" is the only success case. It is logged with status Y and
                        ' does not call WriteLog.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog is keyed by the response row's KMR_Slno, not the request's.
                            ' CDate(DateTime.Now.ToString()) round-trips the time through text in
                            ' the current culture, which drops the fractions of a second.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Covers results with zero or one table, whatever their Error_Code.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On a failed check, the validation DataSet itself becomes the reply, so the
                    ' caller sees its Error_Code and Error_Message.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception is reported with error code 115 and its message, then logged as a
            ' failed response when a request row exists.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
    ''' <summary>
    ''' Returns master data for a new purchase. Scheme and Plan are decoded and passed to the data
    ''' call but are left out of the logged and validated array.
    ''' </summary>
    Public Function GetMasterNewpur(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, opt As String, fund As String, schemetype As String, plntype As String, customfund As String, Scheme As String, Plan As String, Requid As String, Reqsource As String) As String Implements ISmartService.GetMasterNewpur
        Try
            ' Eleven slots, indexes 0 to 10, with Requid last. The order must match the name list
            ' on the next statement.
            Dim responseparam(10) As String
            responseparam(0) = Adminusername
            responseparam(1) = Adminpassword
            responseparam(2) = IMEI
            responseparam(3) = OS
            responseparam(4) = APKVer
            responseparam(5) = opt
            responseparam(6) = fund
            responseparam(7) = schemetype
            responseparam(8) = plntype
            responseparam(9) = customfund
            responseparam(10) = Requid
            Dim responseparamname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, opt, fund, schemetype, plntype, customfund, Requid"
            methodname = "GetMasterNewpur"
            ' As in GetOtherSchemesSwitch, an empty request string skips every later step and the
            ' function returns Nothing.
            responsestring = Preparereqrespstring(methodname, responseparam, responseparamname)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dschk As DataSet
                dschk = Checkvalidadmin_imei(responseparam, responseparamname)
                ' Same check as above: code "500" together with the message "Sucess", compared as
                ' exact strings.
                If dschk.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And dschk.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' Eight decoded values go to the data call in this order: opt, fund,
                    ' schemetype, plntype, customfund, Scheme, Plan, Requid.
                    encDataset = obj.GetMasterData_Newpurchase(obj1.Decode(opt), obj1.Decode(fund), obj1.Decode(schemetype), obj1.Decode(plntype), obj1.Decode(customfund), obj1.Decode(Scheme), obj1.Decode(Plan), obj1.Decode(Requid))
                    ' A reply needs at least two tables to count as a data result, and table 0,
                    ' row 0 carries Error_Code.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with status Y against the request's KMR_Slno and
                            ' skips WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Results with fewer than two tables are logged as failures and returned
                        ' unchanged.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(dschk))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception

            serialize = New JavaScriptSerializer()
            ' Any exception is turned into error code 115 carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, CDate(DateTime.Now.ToString()), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function

End Class
