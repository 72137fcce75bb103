' Five service operations share one pipeline. Each packs its raw arguments with a matching name
' list, builds a request string and logs it as a REQ row, checks the admin credentials and device,
' then calls one data-layer method with the logged row's KMR_Slno and the decoded business
' arguments. The reply dataset, or the validation dataset when the check fails, is converted to a
' dictionary and serialized to JSON, which is returned and logged as a RES row flagged Y or N.
' Only a reply with more than one table and Error_Code "0" in the first row counts as success;
' every other outcome is also sent to WriteLog. Working values such as methodname, responsestring,
' dsreq, encDataset, respDataset, serialize and response are class members, not locals, and
' exceptions are caught and answered with an error reply instead of propagating.
Imports System.Web
Imports System.Web.Services
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Security.Cryptography
Imports System.Data
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Runtime.Serialization.Json
Imports System.Web.Script.Serialization
Imports System.Dynamic

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Serializes what obj.getenachfunds returns for the decoded ihno, modulename, requid and
    ''' reqsource, once the admin and device check passes. Every branch inside Try returns JSON.
    ''' When the request string comes back empty, no branch runs, and a VB Function that reaches End
    ''' Function without a Return gives Nothing.
    ''' </summary>
    Public Function GetEnachFunds(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal ihno As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String) As String Implements ISmartService.GetEnachFunds
        Try
            ' All nine arguments go into this array as received, before any decoding. paramname
            ' lists the same names in the same order, so a new argument must be added at matching
            ' positions in both.
            Dim Parameters As String() = {adminusername, adminpassword, imei, os, apkver, ihno, modulename, requid, reqsource}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, ihno, modulename, requid, reqsource"
            ' methodname and the other working names assigned below are not declared in this
            ' method. They are class members, so their values persist between calls on the same
            ' instance.
            methodname = "GetEnachFunds"
            ' The request string gates the rest: an empty result skips validation, the data call
            ' and the response log.
            responsestring = Preparereqrespstring(methodname, Parameters, paramname)
            ' Logs the request as a REQ row flagged Y, with empty response and reference
            ' arguments. The KMR_Slno in the first returned row becomes the key that the data call
            ' and every RES log row below refer to.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                ' Validation receives the undecoded arguments and their names; only the data call
                ' below receives decoded values.
                Dim dsVaidate As DataSet = Checkvalidadmin_imei(Parameters, paramname)
                ' Success means Error_Code "500" together with Error_Message exactly "Sucess"; any
                ' other spelling, e.g. "Success", takes the failure branch. And, not AndAlso,
                ' evaluates both sides, so a missing Error_Message column throws even when the
                ' code is not "500".
                If dsVaidate.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsVaidate.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' The first argument is the KMR_Slno of the request log row, followed by the
                    ' four business values, each passed through obj1.Decode.
                    encDataset = obj.getenachfunds(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(ihno), obj1.Decode(modulename), obj1.Decode(requid), obj1.Decode(reqsource))
                    ' More than one table is required for success. Example: a two-table reply with
                    ' Error_Code "0" in the first row returns through the Y branch. A one-table
                    ' reply, even with Error_Code "0", falls to the Else below and is logged N and
                    ' passed to WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        ' Tables(0).Rows(0) is read without a row count check, so an empty first
                        ' table raises an exception, which the Catch turns into the error reply.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' On success the RES row is flagged Y and linked to the request
                            ' through its KMR_Slno. WriteLog is called on every other path but not
                            ' on this one.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            ' Reached for any code other than "0", since the ElseIf tests the
                            ' exact negation of the If above. The data reply is still serialized
                            ' and returned to the caller, with the RES row flagged N.
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            ' WriteLog receives the KMR_Slno of the RES row just written, not the
                            ' request row's, plus the serialized reply, a timestamp string, the
                            ' method name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        ' A reply with one table or none is serialized whole and returned, so the
                        ' caller sees whatever error or data it holds.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' When the check fails, the caller receives the validation dataset itself, not
                    ' a data-layer reply.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsVaidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception from the Try block ends here, including one thrown by the serializer
            ' or by indexing an empty table. It is returned as error code 115 carrying ex.Message.
            ' The log call below indexes dsreq, so this path logs only when the request row was
            ' written earlier in the same call.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pipeline as GetEnachFunds, with obj.getbanknames_bypan as the data call.
    ''' fund and pan sit between apkver and modulename, so the ten names and ten values stay aligned
    ''' by position.
    ''' </summary>
    Public Function GetinvBankDetailsBypan(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal pan As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String) As String Implements ISmartService.GetinvBankDetailsBypan
        Try
            Dim Parameters As String() = {adminusername, adminpassword, imei, os, apkver, fund, pan, modulename, requid, reqsource}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, pan, modulename, requid, reqsource"
            methodname = "GetinvBankDetailsBypan"
            responsestring = Preparereqrespstring(methodname, Parameters, paramname)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsVaidate As DataSet = Checkvalidadmin_imei(Parameters, paramname)
                If dsVaidate.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsVaidate.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' Five business arguments are decoded and passed. The credential and device
                    ' arguments, adminusername through apkver, reach only validation and logging.
                    encDataset = obj.getbanknames_bypan(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(pan), obj1.Decode(modulename), obj1.Decode(requid), obj1.Decode(reqsource))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' As in GetEnachFunds, the serialized reply itself goes into the RES
                            ' log row. The three methods below pass responsestring in that
                            ' position instead.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsVaidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function


#Region "Ktrack_CheckProfileComplete"
    ''' <summary>
    ''' Returns the JSON form of obj.Getktrack_checkprofile_completion for the decoded pan,
    ''' customfund, acno and profilefolioflag, using the same validation, branching and logging as
    ''' the methods above.
    ''' </summary>
    Public Function Checkprofilecompletion(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal customfund As String, ByVal acno As String, ByVal profilefolioflag As String, ByVal requid As String, ByVal reqsource As String) As String Implements ISmartService.Checkprofilecompletion

        Try
            ' paramname pairs by position with the nine values in this array, which is all that
            ' Preparereqrespstring and Checkvalidadmin_imei receive.
            Dim Parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, pan, customfund, acno, profilefolioflag}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, pan, Customfund,acno,profilefolioflag"
            methodname = "Checkprofilecompletion"
            responsestring = Preparereqrespstring(methodname, Parameters, paramname)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsVaidate As DataSet = Checkvalidadmin_imei(Parameters, paramname)
                ' This is one of five copies of the same "500"/"Sucess" test in this class, so
                ' changing the success convention of Checkvalidadmin_imei means changing every
                ' copy.
                If dsVaidate.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsVaidate.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' The data call gets the request log key first, then the four business values,
                    ' each decoded, in the order they appear in Parameters.
                    encDataset = obj.Getktrack_checkprofile_completion(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(pan), obj1.Decode(customfund), obj1.Decode(acno), obj1.Decode(profilefolioflag))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The third argument here is responsestring, the request string built
                            ' above. The serialized reply goes only to the caller and, on the
                            ' non-success paths, to WriteLog.
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsVaidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
#End Region

#Region "Ktrack_GetNCTNomineeDetails"
    ''' <summary>
    ''' Returns obj.Ktrack_GetNCTNomineeDetails for one decoded pan, taking only the five credential
    ''' and device arguments besides it. Branching, log flags and exception handling follow
    ''' Checkprofilecompletion.
    ''' </summary>
    Public Function Ktrack_GetNCTNomineeDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String) As String Implements ISmartService.Ktrack_GetNCTNomineeDetails

        Try
            Dim Parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, pan}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, pan"
            methodname = "Ktrack_GetNCTNomineeDetails"
            responsestring = Preparereqrespstring(methodname, Parameters, paramname)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim dsVaidate As DataSet = Checkvalidadmin_imei(Parameters, paramname)
                If dsVaidate.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsVaidate.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' pan is the only business value decoded and passed, after the request log
                    ' key.
                    encDataset = obj.Ktrack_GetNCTNomineeDetails(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(pan))
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    ' The failure reply comes from Checkvalidadmin_imei, so its Error_Code and
                    ' Error_Message are the same fields compared above.
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsVaidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
#End Region

#Region "Ktrack_NCTNomineeDelete"
    ''' <summary>
    ''' Passes the decoded fund, acno, pan, name, type and slno to obj.NCTNomineeDelete once the
    ''' admin and device check succeeds, and returns the reply as JSON in the same shape as the
    ''' other four methods.
    ''' </summary>
    Public Function NCTNomineeDelete(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal acno As String, ByVal pan As String, ByVal name As String, ByVal type As String, ByVal slno As String) As String Implements ISmartService.NCTNomineeDelete

        Try
            ' Eleven values pair by position with the eleven names below. slno here is a caller
            ' argument and is separate from the KMR_Slno read from the request log row.
            Dim Parameters As String() = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, acno, pan, name, type, slno}
            Dim paramname As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, acno, pan, name, type, slno"
            methodname = "NCTNomineeDelete"
            responsestring = Preparereqrespstring(methodname, Parameters, paramname)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim Adminuserresp As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim dsVaidate As DataSet = Checkvalidadmin_imei(Parameters, paramname)
                If dsVaidate.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dsVaidate.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess" Then
                    ' The data call gets seven arguments: the request log key, then the six
                    ' business values, each decoded, in the order they appear in Parameters.
                    encDataset = obj.NCTNomineeDelete(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(acno), obj1.Decode(pan), obj1.Decode(name), obj1.Decode(type), obj1.Decode(slno))
                    If encDataset.Tables.Count > 1 Then
                        ' Success depends only on having at least two tables and on Error_Code in
                        ' the first table's first row. The later tables are not inspected here;
                        ' they reach the caller through serialization.
                        If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then
                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer
                    response = serialize.Serialize(ToDictionary(dsVaidate))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
                    Return response
                End If
            End If

        Catch ex As Exception
            ' Nothing in this Catch rethrows, so callers receive the error reply instead of the
            ' exception, provided building the reply itself succeeds.
            serialize = New JavaScriptSerializer
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")
                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now().ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try

    End Function
#End Region

End Class
