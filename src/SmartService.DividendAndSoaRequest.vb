' Serves several ISmartService operations that all run one request pipeline and answer with JSON
' text. Each method packs its arguments into an array plus a comma-separated list of their names
' in the same order, builds a request string with Preparereqrespstring, logs it as a "REQ" row and
' keeps that row's KMR_Slno as the key for every later response log. When the request string is
' not empty, the admin credentials and device fields go through Checkvalidadmin_imei; only on
' success are the business arguments decoded with obj1.Decode and passed to a data-layer method on
' obj. The resulting DataSet goes through ToDictionary and a new JavaScriptSerializer, is logged
' with status "Y" or "N", and on failure is also written with WriteLog. methodname,
' responsestring, dsreq, encDataset, respDataset, serialize and response are class members rather
' than locals, so each call overwrites them and later steps read what earlier steps stored.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.Services

Partial Public Class SmartService
    Implements ISmartService

#Region "Declarations"
#End Region

#Region "Distributor Details APIs"
    ''' <summary>
    ''' Returns JSON on every path that finishes: the data-layer result, the validation DataSet when
    ''' the check fails, or a Code0115 error object when anything throws. Fund, Uid, PAN and
    ''' Customfund are decoded before they reach fn_Dividend. The first five arguments are used only
    ''' for the request string and validation. When responsestring is empty, no branch runs and the
    ''' function ends with Visual Basic's implicit return value, Nothing.
    ''' </summary>
    Public Function GetDividend(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Uid As String, PAN As String, Customfund As String) As String Implements ISmartService.GetDividend
        Try
            ' paramvalues names these values in the same order, and both are handed together to
            ' Preparereqrespstring and Checkvalidadmin_imei, so adding a parameter means extending
            ' both in step.
            Dim parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Uid, PAN, Customfund}
            Dim paramvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Uid, PAN, Customfund"
            ' methodname is set before anything else so that the request string and any WriteLog
            ' entry made in this call carry this operation's name.
            methodname = "GetDividend"

            ' The prepared request text is logged here as the request body and passed again to
            ' every response log and WriteLog call; an empty result skips all processing below.
            responsestring = Preparereqrespstring(methodname, parameters, paramvalues)

            ' Logging the request first yields dsreq, whose first row's KMR_Slno ties the
            ' data-layer call and every response row back to this request; if it returns no rows,
            ' the first later read of it throws into the catch.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            Dim tmp As String = TamperProofStringDecode(pass, "KBCONSTR")

            If responsestring <> "" Then

                Dim TokenResult As DataSet
                TokenResult = Checkvalidadmin_imei(parameters, paramvalues)
                ' Passes only when the first row has Error_Code "500" and Error_Message exactly
                ' "Sucess"; for example "500" with "Success" fails, and TokenResult is returned as
                ' is. VB's And evaluates both sides, so both columns are read even when the code
                ' already differs.
                If TokenResult.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And TokenResult.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' The request's KMR_Slno goes first, linking the data-layer work to the logged
                    ' request; the remaining arguments arrive encoded and are decoded here.
                    encDataset = obj.fn_Dividend(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Uid), obj1.Decode(PAN), obj1.Decode(Customfund))

                    ' A result with one table or none counts as a failure before Error_Code is
                    ' even read: it is serialized as is, logged with "N" and written to WriteLog.
                    If encDataset.Tables.Count > 1 Then

                        ' Error_Code "0" in the first row of the first table marks success; the
                        ' whole DataSet, every table, is serialized, not only the status table.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                            serialize = New JavaScriptSerializer
                            ' JavaScriptSerializer serializes ToDictionary's result, not the
                            ' DataSet itself, and a new serializer is created for each reply.
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged with status "Y" under the request's KMR_Slno and,
                            ' unlike the failure paths, makes no WriteLog entry.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")

                            Return response

                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            ' Every non-zero Error_Code lands here, so the data layer's own
                            ' DataSet, with its error details, is what the caller receives.
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            ' WriteLog takes its KMR_Slno from the response row just written
                            ' (respDataset), not from dsreq, along with the response JSON, the
                            ' current time as text, the method name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If

                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    ' On failed validation the data layer is never called; the caller sees
                    ' TokenResult's own Error_Code and Error_Message.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(TokenResult))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception above, including a read of a row that is absent, becomes a Code0115
            ' error object carrying ex.Message, serialized the same way as a normal result.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' This reads dsreq, so it is logged only when the request log call at the top returned
            ' a row.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


    ''' <summary>
    ''' Runs the same request-log, validate, call, serialize and log sequence as GetDividend, with
    ''' the same catch handling. Here seven encoded arguments, including Loginmode and InvDistFlag,
    ''' are decoded for the data layer.
    ''' </summary>
    Public Function GetDistributorDetailsbyPAN(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, Uid As String, Loginmode As String, PAN As String, CustomFund As String, InvDistFlag As String) As String Implements ISmartService.GetDistributorDetailsbyPAN
        Dim tmp As String
        Try
            Dim parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Uid, Loginmode, PAN, CustomFund, InvDistFlag}
            Dim paramvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Uid, Loginmode, PAN, CustomFund, InvDistFlag"
            methodname = "GetDistributorDetailsbyPAN"

            responsestring = Preparereqrespstring(methodname, parameters, paramvalues)

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            tmp = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then

                Dim TokenResult As DataSet
                TokenResult = Checkvalidadmin_imei(parameters, paramvalues)
                ' Same gate as in GetDividend: both "500" and "Sucess" must match, and any other
                ' pair sends TokenResult back unchanged as the answer.
                If TokenResult.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And TokenResult.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                    ' The decoded arguments follow the request's KMR_Slno in the same order as the
                    ' method's own parameters, from Fund through InvDistFlag.
                    encDataset = obj.GetDistributorDetailsbyPAN(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(Uid), obj1.Decode(Loginmode), obj1.Decode(PAN), obj1.Decode(CustomFund), obj1.Decode(InvDistFlag))
                    ' Fewer than two tables always counts as failure, whatever the first table
                    ' says; for instance, a single table with Error_Code "0" still takes the "N"
                    ' path.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' This is the only path that skips WriteLog; its response row carries
                            ' status "Y".
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    ' The response log on this path is still keyed by the KMR_Slno from dsreq,
                    ' even though no data-layer call was made.
                    response = serialize.Serialize(ToDictionary(TokenResult))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' The caller gets JSON rather than the exception, under the same Code0115 code used by
            ' GetDividend, with the exception message as detail.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

#End Region

#Region "New Insertsoannewtable"

    ''' <summary>
    ''' Runs the same logged pipeline as the methods above, but with no Try/Catch. An exception from
    ''' logging, validation, decoding or the data layer therefore reaches the caller instead of
    ''' becoming a Code0115 JSON reply. Sixteen decoded values follow KMR_Slno into
    ''' InsertSOARequestByValues. An empty request string ends the function with the implicit return
    ''' value Nothing.
    ''' </summary>
    Public Function InsertSOARequest(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, EmailID As String, Folio As String, Pan As String, Soapwd As String, Soaflag As String, Broker As String, Brokermail As String, Userid As String, Loginflag As String,
                                Password As String, Source As String, reqip As String, reqBy As String, remarks As String,
                                Device As String) As String Implements ISmartService.InsertSOARequest

        ' Twenty-one values: the five validation fields, then the request fields in signature
        ' order with Device last; paramvalues names them in that same order.
        Dim parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, EmailID, Folio, Pan, Soapwd,
                                      Soaflag, Broker, Brokermail, Userid, Loginflag, Password, Source, reqip, reqBy,
                                      remarks, Device}
        Dim paramvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, EmailID, Folio, Pan, Soapwd, " +
                                    "Soaflag, Broker, Brokermail,Userid, Loginflag, Password, Source, reqip, reqBy, remarks, " +
                                    "Device"
        methodname = "InsertSOARequest"
        responsestring = Preparereqrespstring(methodname, parameters, paramvalues)
        ' The returned dsreq supplies KMR_Slno for the data call and for all response rows; with
        ' no Try block, a missing row here surfaces as an exception to the caller.
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        Dim tmp As String = TamperProofStringDecode(pass, "KBCONSTR")
        ' An empty request string falls into the empty Else, so the function ends without an
        ' explicit Return and yields Nothing.
        If responsestring <> "" Then
            Dim TokenResult As DataSet
            TokenResult = Checkvalidadmin_imei(parameters, paramvalues)
            ' If validation fails here, or the data layer returns fewer than two tables, the
            ' result is serialized, logged with "N" and returned to the caller.
            If TokenResult.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And TokenResult.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then

                ' Device is passed before reqip, reqBy and remarks, an order that differs from
                ' both the signature and the parameters array. A change to
                ' InsertSOARequestByValues's parameter list must be checked against this call, not
                ' against the signature.
                encDataset = obj.InsertSOARequestByValues(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(EmailID), obj1.Decode(Folio), obj1.Decode(Pan), obj1.Decode(Soapwd), obj1.Decode(Soaflag), obj1.Decode(Broker), obj1.Decode(Brokermail), obj1.Decode(Userid), obj1.Decode(Loginflag), obj1.Decode(Password), obj1.Decode(Source), obj1.Decode(Device), obj1.Decode(reqip), obj1.Decode(reqBy), obj1.Decode(remarks))

                If encDataset.Tables.Count > 1 Then

                    ' Error_Code "0" means success: the full DataSet is returned as JSON, logged
                    ' with "Y" and not written to WriteLog.
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then

                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then

                        ' Any non-zero Error_Code is answered with the data layer's own DataSet,
                        ' logged with "N" and then written to WriteLog under the response row's
                        ' KMR_Slno.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(TokenResult))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If

                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If

            Else
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(TokenResult))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                Return response
            End If

        Else

        End If

    End Function

#End Region

#Region "Distributor Signup"
    ''' <summary>
    ''' Follows the same pipeline as InsertSOARequest, also with no Try/Catch, so exceptions
    ''' propagate to the caller. Fund, ARNCode, UserId and OTPMsg are decoded for
    ''' fn_DistributorSignup, and an empty request string returns Nothing.
    ''' </summary>
    Public Function DistributorSignup(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, ARNCode As String, UserId As String, OTPMsg As String) As String Implements ISmartService.DistributorSignup
        ' Nine values, named in the same order by paramvalues; the first five feed only the
        ' request string and the validation call.
        Dim parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ARNCode, UserId, OTPMsg}
        Dim paramvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, ARNCode, UserId, OTPMsg"
        methodname = "DistributorSignup"
        responsestring = Preparereqrespstring(methodname, parameters, paramvalues)
        ' dsreq's first row provides the KMR_Slno used as fn_DistributorSignup's first argument
        ' and as the key for every response row.
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        Dim tmp As String = TamperProofStringDecode(pass, "KBCONSTR")
        If responsestring <> "" Then
            Dim TokenResult As DataSet
            TokenResult = Checkvalidadmin_imei(parameters, paramvalues)
            ' Validation must return "500" with the message "Sucess" in its first row; on any
            ' other pair, the TokenResult JSON is returned and logged with "N".
            If TokenResult.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And TokenResult.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                encDataset = obj.fn_DistributorSignup(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(Fund), obj1.Decode(ARNCode), obj1.Decode(UserId), obj1.Decode(OTPMsg))
                ' A DataSet with fewer than two tables goes to the outer Else, which serializes it
                ' as is, logs it with "N" and calls WriteLog.
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Success writes only the "Y" response row, while each failure below also
                        ' calls WriteLog.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' The failure row is logged with status "N", and WriteLog then uses the
                        ' KMR_Slno of this new response row.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(TokenResult))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(TokenResult))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                Return response
            End If
        Else
        End If
    End Function
#End Region

#Region "CapitalGainsByEmailID"
    ''' <summary>
    ''' Takes no Fund argument and does not pass the request's KMR_Slno to the data layer. The last
    ''' five parameters are Optional with an empty-string default, yet they still enter the
    ''' parameters array and the request string. No Try/Catch surrounds the body, and an empty
    ''' request string returns Nothing.
    ''' </summary>
    Public Function CapitalGainsByEmailID(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Email As String, fromdt As String, todate As String, Password As String, PAN As String, Optional trtype As String = "", Optional distUid As String = "", Optional distCode As String = "", Optional StmtFlag As String = "", Optional customfund As String = "") As String Implements ISmartService.CapitalGainsByEmailID
        ' Fifteen values in signature order; any optional value a caller omits appears here as an
        ' empty string.
        Dim parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, Email, fromdt, todate, Password, PAN, trtype, distUid, distCode, StmtFlag, customfund}
        Dim paramvalues As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Email, fromdt, todate, Password, PAN, trtype, distUid, distCode,StmtFlag, customfund"
        methodname = "CapitalGainsByEmailID"
        responsestring = Preparereqrespstring(methodname, parameters, paramvalues)
        ' The request row is logged with Fundparam even though this method has no Fund argument;
        ' afterwards dsreq is read only for KMR_Slno when the response is logged.
        dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
        Dim tmp As String = TamperProofStringDecode(pass, "KBCONSTR")
        If responsestring <> "" Then
            Dim TokenResult As DataSet
            TokenResult = Checkvalidadmin_imei(parameters, paramvalues)
            If TokenResult.Tables(0).Rows(0).Item("Error_Code").ToString = "500" And TokenResult.Tables(0).Rows(0).Item("Error_Message").ToString = "Sucess" Then
                ' Trim runs before obj1.Decode on Email, Password, fromdt and todate, so
                ' surrounding whitespace in their encoded text is dropped, and a Nothing value
                ' among these four throws here. The call passes trtype before PAN, the reverse of
                ' the signature.
                encDataset = obj.fn_Capitalgainsbyemail(obj1.Decode(Email.Trim), obj1.Decode(Password.Trim), obj1.Decode(fromdt.Trim), obj1.Decode(todate.Trim), obj1.Decode(trtype), obj1.Decode(PAN), obj1.Decode(distUid), obj1.Decode(distCode), obj1.Decode(StmtFlag), obj1.Decode(customfund))
                ' As in the other operations, fewer than two tables is a failure regardless of
                ' Error_Code and is returned as is with an "N" log.
                If encDataset.Tables.Count > 1 Then
                    If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString = "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' Success is logged with "Y" under dsreq's KMR_Slno, and the complete
                        ' DataSet is returned.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                        Return response
                    ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString <> "0" Then
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' A non-zero Error_Code returns the data layer's DataSet, logged with "N"
                        ' and written to WriteLog under the response row's KMR_Slno.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(TokenResult))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(encDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            Else
                ' On failed validation fn_Capitalgainsbyemail is never called; the TokenResult
                ' JSON is returned and logged with "N".
                serialize = New JavaScriptSerializer
                response = serialize.Serialize(ToDictionary(TokenResult))
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                Return response
            End If
        Else

        End If
    End Function
#End Region
End Class
