' Exposes three service operations that share one request pipeline: each builds a named list of
' its raw arguments, logs it as a request row, checks the admin credentials and device, calls the
' matching backend method on obj with decoded values, and returns the result as JSON. The request
' log row's KMR_Slno ties everything together, since it goes to the backend call, the response log
' row and the error path. The members methodname, responsestring, dsreq, encDataset, serialize,
' response and respDataset are not declared locally, so they are class state that the catch block
' reads after the try block sets them.
Imports System.Web.Script.Serialization

Partial Public Class SmartService
    Implements ISmartService

    ''' <summary>
    ''' Saves up to three nominees for an account in one call. Each argument arrives still encoded.
    ''' Only the raw values are logged and validated, and only the decoded values reach the backend.
    ''' </summary>
    Public Function NCTNomineeSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal acno As String, ByVal pan As String, ByVal nomname As String, ByVal nomrelation As String, ByVal nomadd1 As String, ByVal nomadd2 As String, ByVal nomadd3 As String, ByVal nomcity As String, ByVal nomstate As String, ByVal nomdob As String, ByVal nomcountry As String, ByVal nompin As String, ByVal slno As String, ByVal nomguardianpan As String, ByVal nomguardianname As String, ByVal nomper As String, ByVal type1 As String,
                                          ByVal nom2name As String, ByVal nom2relation As String, ByVal nom2add1 As String, ByVal nom2add2 As String, ByVal nom2add3 As String, ByVal nom2city As String, ByVal nom2state As String, ByVal nom2country As String, ByVal nom2pin As String, ByVal nom2dob As String, ByVal nom2pan As String, ByVal nom2guardianname As String, ByVal nom2guardianpan As String, ByVal nom2per As String, ByVal type2 As String,
                                          ByVal nom3name As String, ByVal nom3relation As String, ByVal nom3add1 As String, ByVal nom3add2 As String, ByVal nom3add3 As String, ByVal nom3city As String, ByVal nom3state As String, ByVal nom3country As String, ByVal nom3pin As String, ByVal nom3dob As String, ByVal nom3pan As String, ByVal nom3guardianname As String, ByVal nom3guardianpan As String, ByVal nom3per As String, ByVal type3 As String,
                                          ByVal primaryflag1 As String, ByVal primaryflag2 As String, ByVal primaryflag3 As String) As String Implements ISmartService.NCTNomineeSave
        Try
            ' The raw, still-encoded arguments in declaration order (56 values), used for the
            ' request log string and for the admin and device check.
            Dim responsestr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, acno, pan, nomname, nomrelation, nomadd1, nomadd2, nomadd3, nomcity, nomstate, nomdob, nomcountry, nompin, slno, nomguardianpan, nomguardianname, nomper, type1, nom2name, nom2relation, nom2add1, nom2add2, nom2add3, nom2city, nom2state, nom2country, nom2pin, nom2dob, nom2pan, nom2guardianname,
                                           nom2guardianpan, nom2per, type2, nom3name, nom3relation, nom3add1, nom3add2, nom3add3, nom3city, nom3state, nom3country, nom3pin, nom3dob, nom3pan, nom3guardianname, nom3guardianpan, nom3per, type3, primaryflag1, primaryflag2, primaryflag3}
            ' The argument names, kept parallel to responsestr in the same order. Adding or moving
            ' a parameter means changing the array, this list and the backend call together.
            Dim responsestrparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, acno, pan, nomname, nomrelation, nomadd1, nomadd2, nomadd3, nomcity, nomstate, nomdob, nomcountry, nompin, slno, nomguardianpan, nomguardianname, nomper, type1, nom2name, nom2relation, nom2add1, nom2add2, nom2add3, nom2city, nom2state, nom2country, nom2pin, nom2dob, nom2pan, nom2guardianname, nom2guardianpan, nom2per, type2, nom3name, nom3relation, nom3add1, nom3add2, nom3add3, nom3city, nom3state, nom3country, nom3pin, nom3dob, nom3pan, nom3guardianname, nom3guardianpan, nom3per, type3, primaryflag1, primaryflag2, primaryflag3"
            ' Stored on the instance rather than locally because WriteLog in both the failure
            ' paths and the catch block reads it.
            methodname = "NCTNomineeSave"
            Me.responsestring = Preparereqrespstring(Me.methodname, responsestr, responsestrparam)
            ' Unlike the other two methods, this one passes Fundparam through obj1.Decode in every
            ' log call. Its first row's KMR_Slno becomes the key for the backend call and for
            ' every response log row.
            dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")

            ' When responsestring is empty, none of the branches below run and the function ends
            ' without a Return, so the caller receives Nothing.
            If Me.responsestring <> "" Then
                Dim ds = Me.Checkvalidadmin_imei(responsestr, responsestrparam)
                ' Validation passes only when both strings match exactly: Error_Code "500" and
                ' Error_Message "Sucess". Because the operator is And rather than AndAlso, both
                ' sides are always evaluated.
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Arguments are passed by position. Nominee 1's order differs from nominees 2
                    ' and 3 (dob before country and pin, slno in place of pan, guardian pan before
                    ' guardian name), so reordering any of them silently shifts values. The five
                    ' credential and device values are not sent.
                    encDataset = obj.NCTNomineeSave(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(acno), obj1.Decode(pan), obj1.Decode(nomname), obj1.Decode(nomrelation), obj1.Decode(nomadd1), obj1.Decode(nomadd2), obj1.Decode(nomadd3), obj1.Decode(nomcity), obj1.Decode(nomstate), obj1.Decode(nomdob), obj1.Decode(nomcountry), obj1.Decode(nompin), obj1.Decode(slno), obj1.Decode(nomguardianpan), obj1.Decode(nomguardianname), obj1.Decode(nomper), obj1.Decode(type1),
                                                    obj1.Decode(nom2name), obj1.Decode(nom2relation), obj1.Decode(nom2add1), obj1.Decode(nom2add2), obj1.Decode(nom2add3), obj1.Decode(nom2city), obj1.Decode(nom2state), obj1.Decode(nom2country), obj1.Decode(nom2pin), obj1.Decode(nom2dob), obj1.Decode(nom2pan), obj1.Decode(nom2guardianname), obj1.Decode(nom2guardianpan), obj1.Decode(nom2per), obj1.Decode(type2),
                                                    obj1.Decode(nom3name), obj1.Decode(nom3relation), obj1.Decode(nom3add1), obj1.Decode(nom3add2), obj1.Decode(nom3add3), obj1.Decode(nom3city), obj1.Decode(nom3state), obj1.Decode(nom3country), obj1.Decode(nom3pin), obj1.Decode(nom3dob), obj1.Decode(nom3pan), obj1.Decode(nom3guardianname), obj1.Decode(nom3guardianpan), obj1.Decode(nom3per), obj1.Decode(type3),
                                                    obj1.Decode(primaryflag1), obj1.Decode(primaryflag2), obj1.Decode(primaryflag3))
                    ' Success needs more than one table and a first-table Error_Code of "0". For
                    ' example, two tables with code "0" take the success path, two tables with
                    ' code "12" take the error path, and a single table takes the error path even
                    ' if its code is "0".
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            ' The response row reuses the request's KMR_Slno, with the request
                            ' string now in the third argument and flag "Y". The success path
                            ' writes no WriteLog entry.
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            ' The WriteLog key comes from the new response log row, not from
                            ' dsreq.
                            WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        ' The backend dataset is returned to the caller as-is, whatever its single
                        ' table holds.
                        response = serialize.Serialize(ToDictionary(encDataset))
                        Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response

                    End If

                Else
                    serialize = New JavaScriptSerializer()
                    ' A failed check returns the validation dataset itself, so the caller sees its
                    ' Error_Code and Error_Message rather than anything from the backend.
                    response = serialize.Serialize(ToDictionary(ds))
                    Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If

            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Any exception, including one from logging, decoding or a missing row, becomes a
            ' Code0115 error response carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                ' dsreq and responsestring keep whatever values they last held, so an exception
                ' before the request log call can reuse an earlier call's row or fail on Nothing.
                ' In that case the inner Catch swallows the logging failure.
                Me.respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns dashboard data for an agent code and custom fund. It follows the same request,
    ''' validate, backend, log and respond sequence as NCTNomineeSave, but passes Fundparam to the
    ''' logger without decoding it.
    ''' </summary>
    Public Function KtrackgoDashboard(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal agentcode As String, ByVal customfund As String) As String Implements ISmartService.KtrackgoDashboard
        Try
            Dim responsestr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, agentcode, customfund}
            Dim responsestrparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, agentcode, customfund"
            methodname = "KtrackgoDashboard"
            responsestring = Preparereqrespstring(methodname, responsestr, responsestrparam)
            ' Fundparam goes to the logger undecoded here, unlike NCTNomineeSave.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim connstring As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(responsestr, responsestrparam)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' Only agentcode and customfund are decoded and sent, along with the request's
                    ' KMR_Slno.
                    encDataset = obj.KtrackgoDashboard(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(agentcode), obj1.Decode(customfund))
                    ' The same rule applies: more than one table with first-table Error_Code "0"
                    ' counts as success and is logged with "Y"; everything else is logged with "N"
                    ' and also written through WriteLog.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    ' A validation failure returns the check's own dataset as JSON.
                    response = serialize.Serialize(ToDictionary(ds))
                    Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' Exceptions produce a Code0115 response. Logging it is best-effort and reuses
            ' whatever dsreq currently holds.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
    ''' <summary>
    ''' Returns NFO scheme data for a fund and custom fund through the same pipeline as
    ''' KtrackgoDashboard.
    ''' </summary>
    Public Function GetNFOSchemes(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal customfund As String) As String Implements ISmartService.GetNFOSchemes
        Try
            ' fund is not in this array, so it is absent from the logged request string and the
            ' validation input, although it is still decoded and passed to the backend below.
            Dim responsestr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, customfund}
            Dim responsestrparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, customfund"
            methodname = "GetNFOSchemes"
            responsestring = Preparereqrespstring(methodname, responsestr, responsestrparam)
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            Dim connstring As String = TamperProofStringDecode(pass, "KBCONSTR")
            If responsestring <> "" Then
                Dim ds = Checkvalidadmin_imei(responsestr, responsestrparam)
                If ds.Tables(0).Rows(0)("Error_Code").ToString() = "500" And ds.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The backend receives the request's KMR_Slno followed by the decoded fund and
                    ' customfund, in that order.
                    encDataset = obj.GetNFOSchemes(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(fund), obj1.Decode(customfund))
                    ' Success again needs more than one table plus Error_Code "0". A single-table
                    ' result is logged with "N" and returned unchanged.
                    If encDataset.Tables.Count > 1 Then
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString = "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")
                            Return response
                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString <> "0" Then
                            serialize = New JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                            WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                        WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(ds))
                    Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                    WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New JavaScriptSerializer()
            ' An exception becomes a Code0115 response, which is returned whether or not the
            ' response log and WriteLog calls succeed.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                Me.respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
                WriteLog(Me.respDataset.Tables(0).Rows(0)("KMR_Slno").ToString, response, Date.Now.ToString, methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try
            Return response
        End Try
    End Function
End Class
