' Exposes four service operations that each check the caller, pass decoded arguments to a data
' routine on obj, and return that routine's DataSet serialized as JSON. Every method follows the
' same path. It builds a request string from its parameters and logs it as a "REQ" row. It then
' checks credentials and device with Checkvalidadmin_imei, calls the backend with the serial
' number from the request log, and logs a "RES" row before returning. The KMR_Slno read from dsreq
' links the request log row, the backend call and the response log row. methodname,
' responsestring, dsreq, encDataset, respDataset, response and serialize are not declared in these
' methods, so each call overwrites whatever values they held before.
Imports System.Web.Script.Serialization
Imports Prisavo.Online.Integration
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.Net.Mail
Imports System.Web
Imports System.Web.Mail
Imports Microsoft.Reporting.WebForms
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Class SmartService
    Implements ISmartService
#Region "Distributor Functions under this region"

#Region "DistSavefavourite"
    ''' <summary>
    ''' Saves a favourite: AgentCode, InvPan, FavFlag and Name are decoded with obj1.Decode and
    ''' passed to obj.DistSaveFav, while the first five parameters serve only the logging and the
    ''' credential check. The JSON returned comes from one of three DataSets: the backend result,
    ''' the failed validation result, or an error code built from an exception.
    ''' </summary>
    Public Function DistSavefavourite(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, AgentCode As String, InvPan As String, FavFlag As String, Name As String) As String Implements ISmartService.DistSavefavourite
        Dim paramesc() As String
        Dim paramkey As String
        Dim checkparam As DataSet
        Try
            ' paramkey names the values of paramesc in the same order, nine each here with index 5
            ' being AgentCode; the two are always passed together, so adding a parameter means
            ' extending both.
            paramesc = {Adminusername, Adminpassword, IMEI, OS, APKVer, AgentCode, InvPan, FavFlag, Name}
            paramkey = "Adminusername, Adminpassword, IMEI, OS, APKVer, AgentCode, InvPan, FavFlag, Name"
            methodname = "DistSavefavourite"
            ' The string built here is logged as the request body and reused by every response log
            ' call and WriteLog call below.
            responsestring = Preparereqrespstring(methodname, paramesc, paramkey)
            ' Logs the request before any validation, with the decoded Fundparam, empty response
            ' fields, the "REQ" type and "Y"; the first row of the returned DataSet supplies
            ' KMR_Slno, which every later backend and log call in this method reads.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When Preparereqrespstring yields an empty string no branch runs and the function
            ' reaches End Function without a Return, so the caller receives Nothing instead of
            ' JSON.
            If responsestring <> "" Then
                checkparam = Checkvalidadmin_imei(paramesc, paramkey)
                ' Validation passes only when Error_Code is "500" and Error_Message is exactly
                ' "Sucess", spelled as here; for example "500" with "Success" falls to the Else
                ' branch and is returned as a failure.
                If checkparam.Tables(0).Rows(0)("Error_Code").ToString = "500" And checkparam.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only the method-specific parameters are decoded here; the credential and
                    ' device fields went to Checkvalidadmin_imei as received. The request serial
                    ' number ties this backend call to the logged request.
                    encDataset = obj.DistSaveFav(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(AgentCode), obj1.Decode(InvPan), obj1.Decode(FavFlag), obj1.Decode(Name))
                    ' The status row is read only when the result has at least two tables: a
                    ' two-table DataSet has its first row read for EncryptionFlag and Error_Code,
                    ' while a one-table DataSet skips those reads and goes to the Else branch.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        ' An Error_Code of "0" is the success case: the response is logged with
                        ' "Y" and no WriteLog entry is made.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The response log passes the request string as its third argument and
                            ' the request serial number as its fourth, so the "RES" row is keyed
                            ' to the same request.
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' Failures are also written with WriteLog, keyed by the serial number
                            ' from the response log rather than the request one, and stamped with
                            ' the current local time as text.
                            Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A backend DataSet with fewer than two tables is serialized unchanged and
                        ' logged with "N", whatever it contains.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' When validation fails, the validation DataSet itself is serialized, so the
                    ' caller sees the Error_Code and Error_Message produced by
                    ' Checkvalidadmin_imei.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(checkparam))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception from decoding, logging, validation, the backend call or serialization
            ' ends here and becomes a Code0115 error DataSet carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Logging is nested in its own Try because dsreq may have no row when the request
                ' log call was what threw, and reading Rows(0) would then fail again.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "VoiceSearch"
    ''' <summary>
    ''' Runs a voice search: Search_text, Uid and InvDistFlag are decoded and passed to
    ''' obj.ktrack_voice_search with the request serial number, and the validation, logging and
    ''' response branches match DistSavefavourite.
    ''' </summary>
    Public Function VoiceSearch(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Search_text As String, Uid As String, InvDistFlag As String) As String Implements ISmartService.VoiceSearch
        Dim paramesc() As String
        Dim paramkey As String
        Dim checkparam As DataSet
        Try
            ' Eight values here, so paramkey lists eight names in the same order, with Search_text
            ' at index 5.
            paramesc = {Adminusername, Adminpassword, IMEI, OS, APKVer, Search_text, Uid, InvDistFlag}
            paramkey = "Adminusername, Adminpassword, IMEI, OS, APKVer, Search_text, Uid, InvDistFlag"
            methodname = "VoiceSearch"
            responsestring = Preparereqrespstring(methodname, paramesc, paramkey)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                checkparam = Checkvalidadmin_imei(paramesc, paramkey)
                If checkparam.Tables(0).Rows(0)("Error_Code").ToString = "500" And checkparam.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Search_text goes through obj1.Decode like the other fields before reaching
                    ' the search routine, and any exception from decoding lands in the Catch block
                    ' and yields Code0115.
                    encDataset = obj.ktrack_voice_search(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Search_text), obj1.Decode(Uid), obj1.Decode(InvDistFlag))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Rejected credentials or device details return the Checkvalidadmin_imei
                    ' result and never reach the search routine.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(checkparam))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            ' The error JSON is built before any logging is attempted, so its content does not
            ' depend on whether the nested logging succeeds.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "GetNotificationData"
    ''' <summary>
    ''' Fetches notification data through obj.ktrack_notificationdata. There are seven parameters,
    ''' with Fund at index 5 and IhNo at index 6 of paramesc.
    ''' </summary>
    Public Function GetNotificationData(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, IhNo As String) As String Implements ISmartService.GetNotificationData
        Dim paramesc() As String
        Dim paramkey As String
        Dim checkparam As DataSet
        Try
            paramesc = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, IhNo}
            paramkey = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, IhNo"
            methodname = "GetNotificationData"
            responsestring = Preparereqrespstring(methodname, paramesc, paramkey)
            ' Fundparam, not the Fund argument, is decoded for the log calls; the Fund argument is
            ' decoded separately for the backend call below.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                checkparam = Checkvalidadmin_imei(paramesc, paramkey)
                If checkparam.Tables(0).Rows(0)("Error_Code").ToString = "500" And checkparam.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.ktrack_notificationdata(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(IhNo))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Only an Error_Code of "0" logs the response with "Y"; any other
                            ' code, including an empty one, takes the ElseIf branch and logs "N".
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(checkparam))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region
#Region "GetBankManadateFunds Function"
    ''' <summary>
    ''' Looks up mandate funds for a bank account through obj.getBankManadateFunds, passing the
    ''' decoded Fund, ARN, Pan and BankAcNo, which sit at indexes 5 to 8 of paramesc after the five
    ''' shared credential and device fields.
    ''' </summary>
    Public Function GetBankManadateFunds(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, ARN As String, Pan As String, BankAcNo As String) As String Implements ISmartService.GetBankManadateFunds
        Dim paramesc() As String
        Dim paramkey As String
        Dim checkparam As DataSet
        Try
            paramesc = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ARN, Pan, BankAcNo}
            paramkey = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ARN, Pan, BankAcNo"
            methodname = "GetBankManadateFunds"
            responsestring = Preparereqrespstring(methodname, paramesc, paramkey)
            ' As in the other methods, the request is logged before validation, so a rejected call
            ' still leaves a "REQ" row with "Y" followed by a "RES" row with "N".
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                checkparam = Checkvalidadmin_imei(paramesc, paramkey)
                ' Checkvalidadmin_imei receives the full nine-value array, including Pan and
                ' BankAcNo, not only the first five fields.
                If checkparam.Tables(0).Rows(0)("Error_Code").ToString = "500" And checkparam.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    encDataset = obj.getBankManadateFunds(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(ARN), obj1.Decode(Pan), obj1.Decode(BankAcNo))
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString

                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result without a status table is still returned to the caller as JSON
                        ' rather than being replaced by an error code.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(checkparam))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            ' Code0115 is used for every exception caught in these four methods, so ex.Message is
            ' what distinguishes one failure from another in the response.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                Call WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
#End Region

#End Region
End Class
