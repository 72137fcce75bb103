' Handles three mobile-service calls (accepting terms, reading SIP fund details, and pre-checking
' a transaction) through one shared pipeline. Each call logs the raw request, validates the admin
' credentials and device with Checkvalidadmin_imei, decodes the business arguments with
' obj1.Decode, and passes them to a data-layer method on obj. The resulting DataSet is serialized
' to JSON and returned. The request log row's KMR_Slno ties the request log, the response log and
' WriteLog entries together. Working values such as methodname, responsestring, dsreq, encDataset
' and response are class fields rather than locals, so each call overwrites what the previous call
' left there.
Imports System.Web.Script.Serialization

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Records that a user accepted the terms for a module and fund, returning the data layer's
    ''' DataSet as JSON whether it reports success or an error code.
    ''' </summary>
    Public Function AcceptTermsAndConditions(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Uid As String, ByVal ModuleName As String, ByVal CustomFund As String) As String Implements ISmartService.AcceptTermsAndConditions
        Try
            ' The order of req must match the comma-separated names in param, because both are
            ' passed together to Preparereqrespstring and Checkvalidadmin_imei.
            Dim req() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Uid, ModuleName, CustomFund}
            Dim param As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Uid, ModuleName, CustomFund"
            methodname = "AcceptTermsAndConditions"
            ' The built string is logged as the request text, and it is reused as the
            ' response-side log text in every later logging call of this method.
            responsestring = Preparereqrespstring(methodname, req, param)
            ' The "REQ" row is written before validation, so even rejected calls are logged; its
            ' KMR_Slno is read from dsreq by every later step.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet
                ds = Checkvalidadmin_imei(req, param)
                ' Validation passes only when the check returns code "500" together with the exact
                ' message text "Sucess"; VB's And evaluates both comparisons.
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Only Uid, ModuleName and CustomFund are decoded; the admin and device values
                    ' were consumed by the validity check above.
                    encDataset = obj.acceptTermsConditions(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Uid).ToString, obj1.Decode(ModuleName).ToString, obj1.Decode(CustomFund).ToString)
                    ' A result with one table or none skips the error-code inspection and is
                    ' returned as-is, logged with flag "N".
                    If encDataset.Tables.Count > 1 Then
                        ' Reading EncryptionFlag or Error_Code throws if the first table has no
                        ' rows or lacks the column, which sends control to the Catch block.
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString
                        ' Error_Code "0" marks success: the response log row is written with "Y"
                        ' and, unlike every other branch, no WriteLog entry is made.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog uses the KMR_Slno returned by the response log insert, so
                            ' the file entry can be matched to the database row.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On failed validation the caller receives the check's own DataSet, carrying
                    ' its error code and message, rather than any fund data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception is turned into a Code0115 error DataSet carrying the exception
            ' message, so the method returns JSON instead of throwing.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' dsreq is Nothing when the exception occurred before the request log row was created,
            ' so this logging is wrapped to keep the error response intact.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Returns SIP fund details for a PAN, filtered by a year flag and fund, following the same
    ''' validate, call, serialize and log sequence as the method above.
    ''' </summary>
    Public Function GetSipFundDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal YearFlag As String, ByVal customfund As String) As String Implements ISmartService.GetSipFundDetails
        Try
            Dim req() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, YearFlag, customfund}
            Dim param As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Pan, YearFlag, customfund"
            methodname = "GetSipFundDetails"
            ' For example, with methodname "GetSipFundDetails", the eight values in req are
            ' combined with the names in param into the string logged here.
            responsestring = Preparereqrespstring(methodname, req, param)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet
                ds = Checkvalidadmin_imei(req, param)
                ' Same gate as elsewhere: both the "500" code and the "Sucess" message are
                ' required before any fund data is fetched.
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' Pan is converted with ToString, while the decoded YearFlag and customfund
                    ' are passed exactly as Decode returns them.
                    encDataset = obj.getSipFundDetails(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Pan).ToString, obj1.Decode(YearFlag), obj1.Decode(customfund))
                    ' When the data layer returns more than one table, the first table's row holds
                    ' the status columns; otherwise the result goes to the Else branch below.
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            ' Success is logged with "Y" only in the database; a WriteLog entry is
                            ' reserved for error outcomes.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' Validation failures return the checker's DataSet, so the client sees its
                    ' error code instead of fund data.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions from decoding, the data layer or serialization all end here with the same
            ' Code0115 error shape.
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Asks the data layer whether a proposed transaction (fund, scheme, amount, holder number,
    ''' type and optional SIP dates and flag) is allowed, returning its verdict as JSON.
    ''' </summary>
    Public Function CheckTransactionValidation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Amount As String, ByVal Ihno As String, ByVal TrType As String, ByVal SipSrtDt As String, ByVal SipEndDt As String, ByVal SipFlg As String) As String Implements ISmartService.CheckTransactionValidation
        Try
            ' Thirteen values are sent to the checks: five admin and device values followed by the
            ' eight transaction fields, in the same order as the param names.
            Dim req() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Amount, Ihno, TrType, SipSrtDt, SipEndDt, SipFlg}
            Dim param As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Scheme, Amount, Ihno, TrType, SipSrtDt, SipEndDt, SipFlg"
            methodname = "CheckTransactionValidation"
            responsestring = Preparereqrespstring(methodname, req, param)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim ds As DataSet
                ds = Checkvalidadmin_imei(req, param)
                ' A transaction is only checked once the caller and device pass
                ' Checkvalidadmin_imei with code "500" and message "Sucess".
                If ds.Tables(0).Rows(0)("Error_Code").ToString = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString = "Sucess" Then
                    ' All eight transaction fields are decoded to strings, including Amount and
                    ' the SIP dates, so any parsing of them is left to the data layer.
                    encDataset = obj.checkTransactionValidation(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, obj1.Decode(Fund).ToString, obj1.Decode(Scheme).ToString, obj1.Decode(Amount).ToString, obj1.Decode(Ihno).ToString, obj1.Decode(TrType).ToString, obj1.Decode(SipSrtDt).ToString, obj1.Decode(SipEndDt).ToString, obj1.Decode(SipFlg).ToString)
                    If encDataset.Tables.Count > 1 Then
                        flag = encDataset.Tables(0).Rows(0)("EncryptionFlag").ToString
                        ' Error_Code "0" means the data layer accepted the transaction; other
                        ' codes are returned unchanged, so the client reads the reason from the
                        ' same JSON shape.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(Me.ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A DataSet with one table or fewer is treated as an error outcome and
                        ' logged with "N" without reading Error_Code.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(Me.ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The response here describes why the caller or device was rejected, not
                    ' anything about the transaction.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(Me.ToDictionary(ds))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(Me.ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' If the request row was never logged or the log insert fails, the inner Catch
                ' swallows that failure and the Code0115 JSON is still returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
