Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Returns PAN-based communication details as JSON, behind a logged request and an admin and
    ''' device check. The steps run in a fixed order: build the request string, log it as "REQ",
    ''' validate through Checkvalidadmin_imei, and call fnpancommunicatedtls with the decoded pan,
    ''' Customfund and Ri_flg. The response is then logged as "RES", with a WriteLog record added
    ''' only on failure. When Preparereqrespstring yields an empty string, no branch returns and the
    ''' function ends with Nothing.
    ''' </summary>
    Public Function panbasecommunicationdetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal Customfund As String, ByVal Ri_flg As String) As String Implements ISmartService.panbasecommunicationdetails
        Try
            'Checking Admin credencials
            Dim PUBValue1() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan, Customfund, Ri_flg}
            ' Value1 names the parameters in the same order as PUBValue1. Both are handed together
            ' to Preparereqrespstring and Checkvalidadmin_imei, so a parameter added to one needs
            ' the same position in the other.
            Dim Value1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan, Customfund, Ri_flg"
            ' methodname, responsestring, dsreq, encDataset, respDataset, serialize and response
            ' are class members shared by every method in this file, not locals.
            methodname = "panbasecommunicationdetails"
            responsestring = Preparereqrespstring(methodname, PUBValue1, Value1)
            ' The request is logged before any validation, using Fundparam from class state rather
            ' than this call's Fund. The KMR_Slno of this log row keys every response log entry
            ' below.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            'calling services methods
            If responsestring <> "" Then
                Dim adminDataset As DataSet = Checkvalidadmin_imei(PUBValue1, Value1)
                ' Admin validation passes only when the first row carries Error_Code "500"
                ' together with Error_Message "Sucess", spelled exactly so. Any other pair sends
                ' the admin DataSet itself back as the response.
                If adminDataset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminDataset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    encDataset = obj.fnpancommunicatedtls(obj1.Decode(pan), obj1.Decode(Customfund), obj1.Decode(Ri_flg))
                    ' A result with a single table is treated as a failure without reading its
                    ' codes. With two or more tables, Error_Code "0" in the first table's first
                    ' row means success.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Successful responses are logged with status "Y" and get no WriteLog
                            ' record.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' Failures get both a response log entry marked "N" and a WriteLog
                            ' record keyed by the KMR_Slno that the response log returns.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If

                Else
                    ' A rejected admin check returns the validation codes to the caller rather
                    ' than a data error, and logs them as a failure.
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Any exception becomes error Code0115 carrying the exception message, serialized the
            ' same way as a normal response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            ' If the failure came before the request log produced dsreq, reading its KMR_Slno
            ' throws here and is swallowed.
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Saves PAN-based contact details using the same log, validate, call and log sequence as
    ''' panbasecommunicationdetails. pan, email, phone, address, Customfund and RIFlag each pass
    ''' through obj1.Decode before fnsavepancommunicatedtls receives them. Fund only takes part in
    ''' the request string and the admin check.
    ''' </summary>
    Public Function panbasecommunicationdetails_save(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal email As String, ByVal phone As String, ByVal address As String, ByVal Customfund As String, ByVal RIFlag As String) As String Implements ISmartService.panbasecommunicationdetails_save
        Try
            'Checking Admin credencials
            Dim PUBValue1() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan, email, phone, address, Customfund, RIFlag}
            Dim Value1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan, email, phone, address, Customfund, RIFlag"
            methodname = "panbasecommunicationdetails_save"
            responsestring = Preparereqrespstring(methodname, PUBValue1, Value1)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            'calling services methods
            If responsestring <> "" Then
                Dim adminDataset As DataSet = Checkvalidadmin_imei(PUBValue1, Value1)
                ' The admin check accepts only the "500" and "Sucess" pair; any other result ends
                ' the call before anything is saved.
                If adminDataset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminDataset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    encDataset = obj.fnsavepancommunicatedtls(obj1.Decode(pan), obj1.Decode(email), obj1.Decode(phone), obj1.Decode(address), obj1.Decode(Customfund), obj1.Decode(RIFlag))
                    ' The save result follows the same rule as the read calls: one table counts as
                    ' failure, and otherwise the first row's Error_Code "0" means success.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' Success is logged as "Y" with no WriteLog record, just as in the
                            ' read methods.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If

                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Exceptions from decoding, validation or the save itself all surface to the caller as
            ' Code0115 with the exception text.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Stores a profile image for a PAN inside the same log and admin-check wrapper. image is left
    ''' out of PUBValue1 and Value1, so it is neither in the logged request string nor seen by the
    ''' admin check.
    ''' </summary>
    Public Function profileimage_save(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal image As String) As String Implements ISmartService.profileimage_save
        Try
            'Checking Admin credencials
            Dim PUBValue1() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan}
            Dim Value1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, pan"
            methodname = "profileimage_save"
            responsestring = Preparereqrespstring(methodname, PUBValue1, Value1)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            'calling services methods
            If responsestring <> "" Then
                Dim adminDataset As DataSet = Checkvalidadmin_imei(PUBValue1, Value1)
                If adminDataset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminDataset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only pan is decoded; image is forwarded to fnsaveprofileimage exactly as
                    ' received.
                    encDataset = obj.fnsaveprofileimage(obj1.Decode(pan), image)
                    ' As in the other methods, a single-table result is returned as a failure with
                    ' its own content serialized.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If

                Else
                    ' A failed admin check returns the admin DataSet's codes unchanged and marks
                    ' the response log "N".
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


    ''' <summary>
    ''' Returns notifications for a user id through fngetnotifications, with the same request log,
    ''' admin check and response logging as the other methods. It takes no Fund value, so only the
    ''' admin fields and uid form the request string.
    ''' </summary>
    Public Function getNotifications(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal uid As String) As String Implements ISmartService.getNotifications
        Try
            'Checking Admin credencials
            Dim PUBValue1() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, uid}
            ' Six names for the six values in PUBValue1, in the same order.
            Dim Value1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,uid"
            methodname = "getNotifications"
            responsestring = Preparereqrespstring(methodname, PUBValue1, Value1)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            'calling services methods
            If responsestring <> "" Then
                Dim adminDataset As DataSet = Checkvalidadmin_imei(PUBValue1, Value1)
                If adminDataset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminDataset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' uid is the only value decoded and passed to the data call.
                    encDataset = obj.fngetnotifications(obj1.Decode(uid))
                    ' The same table-count rule applies: one table means failure, and otherwise
                    ' the first row's Error_Code decides.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If

                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Any exception, including one raised while decoding uid, is reported as Code0115 with
            ' its message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Looks up folios through fnFoliowithmobile inside the same log and admin-check wrapper.
    ''' Unlike the other methods in this file, Fund is also decoded and passed to the data call,
    ''' together with Userid, Mobile, Pin and Customfund.
    ''' </summary>
    Public Function Foliowithmobile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal Mobile As String, ByVal Pin As String, ByVal Customfund As String) As String Implements ISmartService.Foliowithmobile
        Try
            'Checking Admin credencials
            Dim PUBValue1() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, Mobile, Pin, Customfund}
            Dim Value1 As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, Userid, Mobile, Pin, Customfund"
            methodname = "Foliowithmobile"
            responsestring = Preparereqrespstring(methodname, PUBValue1, Value1)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            'calling services methods
            If responsestring <> "" Then
                Dim adminDataset As DataSet = Checkvalidadmin_imei(PUBValue1, Value1)
                If adminDataset.Tables(0).Rows(0)("Error_Code").ToString() = "500" And adminDataset.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Five decoded values go to fnFoliowithmobile in the order Fund, Userid,
                    ' Mobile, Pin, Customfund.
                    encDataset = obj.fnFoliowithmobile(obj1.Decode(Fund), obj1.Decode(Userid), obj1.Decode(Mobile), obj1.Decode(Pin), obj1.Decode(Customfund))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' A successful lookup is logged as "Y" and returned without a WriteLog
                            ' record.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        ' A single-table result is logged as "N" and written to WriteLog before
                        ' its content is returned.
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If

                Else
                    ' A failed admin check sends the admin DataSet's own codes back, logged as
                    ' "N".
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(adminDataset))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' As in the other methods, the exception message travels inside the Code0115 response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

End Class
