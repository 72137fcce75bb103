' Four service operations share one request pipeline. Each packs its arguments into a string array
' with a matching name list and builds a request string with Preparereqrespstring. It records that
' string through obj.SmartService_InserLogRequest with "REQ", checks the caller with
' Checkvalidadmin_imei, then calls the same-named method on obj and returns the resulting DataSet
' as JSON through ToDictionary and JavaScriptSerializer. KMR_Slno from the request row ties the
' obj call and the later "RES" record together. The members methodname, responsestring, dsreq,
' encDataset, respDataset, serialize and response are assigned rather than declared in these
' methods, so all four write the same state.
Imports System.ServiceModel.Activation
Imports System.Web.Script.Serialization
Imports System.ServiceModel

Partial Public Class SmartService
    Implements ISmartService


    ''' <summary>
    ''' Takes the five caller fields plus i_ifsc. All six values go into the request string and the
    ''' caller check, but only i_ifsc goes through obj1.Decode before
    ''' obj.Getktrack_enach_bank_valid. The JSON returned is whichever DataSet the chosen branch
    ''' holds: the obj result, the failing check result or the Code0115 error.
    ''' </summary>
    Public Function ktrack_enach_bank_valid(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_ifsc As String) As String Implements ISmartService.ktrack_enach_bank_valid
        Try
            ' New String(5) sets the upper bound, not the length, so the array has six slots, one
            ' per argument, in the order Parametername names them.
            Dim reqparam() As String = New String(5) {Adminusername, Adminpassword, IMEI, OS, APKVer, i_ifsc}
            ' Lists the six names in the same order as reqparam, and the two travel together into
            ' both Preparereqrespstring and Checkvalidadmin_imei.
            Dim Parametername As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,i_ifsc"
            methodname = "ktrack_enach_bank_valid"
            responsestring = Preparereqrespstring(methodname, reqparam, Parametername)
            ' This runs before the caller check, so every call that gets this far is recorded with
            ' "REQ" and "Y" whatever the later outcome. dsreq's first row supplies KMR_Slno to the
            ' obj call and to every "RES" record below.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            ' When responsestring is empty, no branch inside runs and no Return is reached, so the
            ' function returns Nothing, the default for a String function. The "REQ" record above
            ' has still been written.
            If Not responsestring = "" Then
                ' The check receives the whole array, caller fields and lookup value alike,
                ' together with the same name list.
                Dim checkadmin As DataSet = Checkvalidadmin_imei(reqparam, Parametername)
                ' VB's And evaluates both sides, so the first row of checkadmin must carry both
                ' columns. The caller passes only with the exact pair "500" and "Sucess", spelled
                ' as here. Any other pair, for example "500" with a different message, falls to
                ' the last Else branch.
                If checkadmin.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And checkadmin.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' KMR_Slno from the request row is passed first, ahead of the value run
                    ' through obj1.Decode, as in the three sibling methods.
                    encDataset = obj.Getktrack_enach_bank_valid(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(i_ifsc))
                    ' Only a result with two or more tables has its Error_Code read. A one-table
                    ' result goes straight to the Else branch. If Tables(0) has no rows, Rows(0)
                    ' throws and the Catch handles it.
                    If encDataset.Tables.Count > 1 Then
                        ' This is the only path that records "Y" and skips WriteLog. Its "RES"
                        ' record reuses responsestring, the request text, not the JSON response.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog takes KMR_Slno from respDataset, the row returned by the
                            ' "RES" call, not from dsreq. It also gets the JSON, the current time
                            ' as text, the method name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A result with one table (or none) arrives here. It is still serialized
                        ' and returned, but it is recorded with "N" and passed to WriteLog, the
                        ' same as a nonzero Error_Code.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On a failed caller check, the JSON sent back is the check's own DataSet, so
                    ' the caller sees its Error_Code and Error_Message and obj is never called.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' The error JSON is built before any recording, so it exists even if recording fails.
            ' ex.Message goes into it through obj.GetErrorcode with Code0115.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' dsreq may be Nothing or have no rows if the exception came from the "REQ" call
                ' or earlier, and the "RES" call itself may throw. The surrounding Try lets either
                ' case through.
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' Every exception returns the Code0115 JSON, whether or not it was recorded.
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Same pipeline and branch rules as ktrack_enach_bank_valid, with AgentCode as the sixth value
    ''' and the only one passed through obj1.Decode before obj.Ktrack_GetAgentName_Taltevia.
    ''' </summary>
    Public Function Ktrack_GetAgentName_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal AgentCode As String) As String Implements ISmartService.Ktrack_GetAgentName_Taltevia
        Try
            ' Upper bound 5 again gives six slots, and AgentCode takes the slot i_ifsc has in the
            ' method above.
            Dim reqparam() As String = New String(5) {Adminusername, Adminpassword, IMEI, OS, APKVer, AgentCode}
            Dim Parametername As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,AgentCode"
            methodname = "Ktrack_GetAgentName_Taltevia"
            responsestring = Preparereqrespstring(methodname, reqparam, Parametername)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If Not responsestring = "" Then
                Dim checkadmin As DataSet = Checkvalidadmin_imei(reqparam, Parametername)
                If checkadmin.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And checkadmin.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' The call is qualified with obj and takes two arguments, so it goes to obj
                    ' rather than recursing into this six-argument service method of the same
                    ' name.
                    encDataset = obj.Ktrack_GetAgentName_Taltevia(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(AgentCode))
                    ' A one-table result is returned but recorded with "N" and written through
                    ' WriteLog, the same as an Error_Code other than "0".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' A failed caller check returns checkadmin's JSON, and the obj method above is
                    ' never reached.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Takes twelve arguments: the five caller fields followed by seven lookup values. All twelve
    ''' appear in the request string and the caller check, while only the seven are passed through
    ''' obj1.Decode.
    ''' </summary>
    Public Function Ktrack_EUINValidation_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal BroCode As String, ByVal SubBroCode As String, ByVal Euin As String, ByVal TrDate As String, ByVal OutFlag As String, ByVal AllowFlag As String) As String Implements ISmartService.Ktrack_EUINValidation_Taltevia
        Try
            ' Upper bound 11 gives twelve slots, and Parametername lists the same twelve names in
            ' the same order. Adding a parameter means changing the bound, the initializer and the
            ' name list together.
            Dim reqparam() As String = New String(11) {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, BroCode, SubBroCode, Euin, TrDate, OutFlag, AllowFlag}
            Dim Parametername As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, BroCode, SubBroCode, Euin, TrDate, OutFlag, AllowFlag"
            methodname = "Ktrack_EUINValidation_Taltevia"
            responsestring = Preparereqrespstring(methodname, reqparam, Parametername)
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
            If Not responsestring = "" Then
                Dim checkadmin As DataSet = Checkvalidadmin_imei(reqparam, Parametername)
                If checkadmin.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And checkadmin.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Each lookup input is decoded separately. The argument order must match
                    ' Ktrack_EUINValidation_Taltevia in GetData: Fund, BroCode, SubBroCode, Euin,
                    ' TrDate, OutFlag, AllowFlag.
                    encDataset = obj.Ktrack_EUINValidation_Taltevia(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(Fund), obj1.Decode(BroCode), obj1.Decode(SubBroCode), obj1.Decode(Euin), obj1.Decode(TrDate), obj1.Decode(OutFlag), obj1.Decode(AllowFlag))
                    ' Same rules as the first method: two or more tables with Error_Code "0" is
                    ' the only outcome recorded with "Y".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' Results with one table or none are still returned, recorded with "N" and
                        ' passed to WriteLog.
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' checkadmin's JSON is returned and recorded when the caller fails the
                    ' "500"/"Sucess" test.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkadmin))
                    respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            ' The result is Code0115 no matter which step threw, including the obj call with its
            ' seven values.
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Takes thirteen arguments: five caller fields and eight link inputs. Unlike the three methods
    ''' above, this one passes Fundparam to obj.SmartService_InserLogRequest as it stands, without
    ''' obj1.Decode, and every "RES" record here carries the JSON response instead of the request
    ''' string.
    ''' </summary>
    Public Function GenerateDistLinks(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal agentid As String, ByVal subbroker As String, ByVal euin As String, ByVal scheme As String, ByVal ipadd As String, ByVal customfund As String, ByVal plan As String, ByVal opt As String) As String Implements ISmartService.GenerateDistLinks
        Try
            ' Upper bound 12 gives thirteen slots. The last names in Parametername are joined
            ' without spaces, but their order still matches this array.
            Dim reqparam() As String = New String(12) {adminusername, adminpassword, imei, os, apkver, agentid, subbroker, euin, scheme, ipadd, customfund, plan, opt}
            Dim Parametername As String = "adminusername, adminpassword, imei, os, apkver, agentid, subbroker, euin, scheme, ipadd, customfund,plan,opt"
            methodname = "GenerateDistLinks"
            responsestring = Preparereqrespstring(methodname, reqparam, Parametername)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If Not responsestring = "" Then
                Dim checkadmin As DataSet = Checkvalidadmin_imei(reqparam, Parametername)
                If checkadmin.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And checkadmin.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' KMR_Slno comes first, then eight values each passed through obj1.Decode in
                    ' the order agentid, subbroker, euin, scheme, ipadd, customfund, plan, opt.
                    ' obj.GenerateDistLinks takes them by position, so this order must match its
                    ' parameters.
                    encDataset = obj.GenerateDistLinks(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(agentid), obj1.Decode(subbroker), obj1.Decode(euin), obj1.Decode(scheme), obj1.Decode(ipadd), obj1.Decode(customfund), obj1.Decode(plan), obj1.Decode(opt))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The third argument is response, the serialized JSON, where the
                            ' sibling methods pass responsestring. The "Y" flag still marks the
                            ' only success path.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog still receives responsestring as its last argument, so the
                            ' request text appears there while the "RES" record holds the JSON.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' One table or none takes this branch, whose result is recorded with "N"
                        ' even if the single table holds an Error_Code of "0".
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' On a failed check, checkadmin's JSON is both returned and stored in the
                    ' "RES" record.
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(checkadmin))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' Here response is the Code0115 JSON, so for this method the "RES" record holds
                ' the exception's message and not the request text.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            ' The error JSON is returned even when the inner Try skipped recording.
            Return response
        End Try
    End Function
End Class
