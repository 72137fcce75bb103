Imports System.Web.Script.Serialization

Partial Public Class SmartService
    Implements ISmartService

    'Note: If you change the class name "SmartService" here, you must also update the reference to "SmartService" in Web.config.


    Public Function DeAssociateFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Foliono As String) As String Implements ISmartService.DeAssociateFolio
        ' Everything, including building the log text, runs inside the Try, so any failure becomes
        ' a Code0115 JSON reply instead of an unhandled exception.
        Try
            ' These values stay encoded: the same array goes to the request log and to
            ' Checkvalidadmin_imei. Only Fund and Foliono are decoded later, for the data call.
            Dim allparameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Foliono}
            Dim allKeys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Foliono"
            ' methodname and responsestring are shared fields that the log and WriteLog calls
            ' below read back, so they must be set before anything else.
            methodname = "DeAssociateFolio"
            responsestring = Preparereqrespstring(methodname, allparameters, allKeys)
            ' The REQ row is written before validation, so rejected and failing calls are recorded
            ' too. Its KMR_Slno is what every later RES call passes back.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(allparameters, allKeys)
                ' Rows(0)(name) is the default-property form of Rows(0).Item(name). Validation
                ' succeeds only on the exact pair "500" and "Sucess".
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Fund and Foliono are decoded inline; if either Decode fails, the Catch still
                    ' logs against the REQ row already stored in dsreq.
                    encDataset = obj.Fun_DeAssociateFolio(obj1.Decode(Fund), obj1.Decode(Foliono))
                    ' A result with only one table is treated as failure, whatever table 0
                    ' reports.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success writes only a RES row with flag "Y"; WriteLog is reserved
                            ' for outcomes logged with "N".
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' The number passed to WriteLog comes from respDataset, the RES row
                            ' just inserted, not from dsreq.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The validator's own DataSet is returned, so the client sees its error code
                    ' and message unchanged.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception text goes back to the client inside the Code0115 error.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function


#Region "Account Aggregator"

    ''' <summary>
    ''' Looks up personal details for a PAN through GetPersonaldetByPAN, following the same sequence
    ''' of log, validate, call, serialize and log as DeAssociateFolio.
    ''' </summary>
    Public Function GetPersonalDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String Implements ISmartService.GetPersonalDetailsbyPAN
        Try
            ' Customfund is logged and validated in encoded form like the rest, then decoded
            ' together with Fund and PAN for the lookup.
            Dim allparameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund}
            Dim allKeys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund"
            methodname = "GetPersonalDetailsbyPAN"
            responsestring = Preparereqrespstring(methodname, allparameters, allKeys)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(allparameters, allKeys)
                ' And does not short-circuit, so both the code column and the message column are
                ' read even when the code already differs from "500".
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The three decoded values are passed in the order Fund, PAN, Customfund, the
                    ' same order the other by-PAN lookups below use.
                    encDataset = obj.GetPersonaldetByPAN(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        ' The If and its ElseIf together cover every code value, so with two or
                        ' more tables this block always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' The DataSet is serialized even with fewer than two tables, so the client
                        ' receives whatever tables came back.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If dsreq is Nothing or has no rows, this line throws and the inner Catch lets
                ' the error reply go out without a log entry.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function

    ''' <summary>
    ''' Returns bank details for a PAN via GetBankdetByPAN; only methodname and the data call differ
    ''' from GetPersonalDetailsbyPAN.
    ''' </summary>
    Public Function GetBankDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String Implements ISmartService.GetBankDetailsbyPAN
        Try
            Dim allparameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund}
            Dim allKeys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund"
            ' The name set here is the one the REQ, RES and WriteLog entries record for this call.
            methodname = "GetBankDetailsbyPAN"
            responsestring = Preparereqrespstring(methodname, allparameters, allKeys)
            ' dsreq is a class field that every method reassigns, so its KMR_Slno is read back
            ' within this same call.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(allparameters, allKeys)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The decoded Fund, PAN and Customfund go to the bank lookup; its DataSet is
                    ' kept in the shared encDataset field.
                    encDataset = obj.GetBankdetByPAN(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            ' JavaScriptSerializer turns the dictionary from ToDictionary into the
                            ' JSON string returned to the client.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog receives, in order: the RES row number, the JSON reply, the
                            ' current time as text, the method name and the logged request.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed check returns the validator's result instead of calling the bank
                    ' lookup, so no bank data is read.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The Code0115 reply is built before any logging is tried, so it is returned even when
            ' both log calls fail.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function

    ''' <summary>
    ''' Returns nominee details for a PAN through GetNomineedetByPAN, with the same validation and
    ''' logging as the other by-PAN methods.
    ''' </summary>
    Public Function GetNomineeDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String Implements ISmartService.GetNomineeDetailsbyPAN
        Try
            Dim allparameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund}
            Dim allKeys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund"
            methodname = "GetNomineeDetailsbyPAN"
            ' The request text is built from the encoded values and the key list above, under the
            ' name "GetNomineeDetailsbyPAN".
            responsestring = Preparereqrespstring(methodname, allparameters, allKeys)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(allparameters, allKeys)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only after validation succeeds is anything decoded; until then all eight
                    ' inputs are handled in encoded form.
                    encDataset = obj.GetNomineedetByPAN(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        ' Code "0" in table 0 marks success; any other code still returns the full
                        ' DataSet, tables included, but is logged with "N".
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Both non-success paths insert a RES row with "N" first, then pass that
                        ' row's number to WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' On rejection the client gets the validator's DataSet as JSON, and the
                    ' nominee lookup is never called.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' The exception message itself becomes the error text the client receives.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response

        End Try
    End Function

    ''' <summary>
    ''' Returns FATCA details for a PAN via GetFATCAdetByPAN, following the same request log, admin
    ''' check, lookup and response log.
    ''' </summary>
    Public Function GetFATCADetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String Implements ISmartService.GetFATCADetailsbyPAN
        Try
            Dim allparameters() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund}
            Dim allKeys As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, Customfund"
            methodname = "GetFATCADetailsbyPAN"
            ' responsestring holds the request text; the RES log calls below pass it again
            ' alongside the REQ row number.
            responsestring = Preparereqrespstring(methodname, allparameters, allKeys)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(allparameters, allKeys)
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' The decoded values go to the FATCA lookup; its result replaces whatever
                    ' encDataset held from an earlier call.
                    encDataset = obj.GetFATCAdetByPAN(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On success the method returns right after the "Y" log row, with no
                            ' WriteLog call.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        ' Here the result had fewer than two tables, and it is logged and written
                        ' to the log file as a failure.
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' The rejection reply is the admin check's own DataSet, serialized without
                    ' change.
                    response = serialize.Serialize(ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If


        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Every exception, whatever its type, maps to the single code Code0115.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, System.DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The reply goes back whether or not the logging above succeeded.
            Return response

        End Try
    End Function

#End Region

End Class
