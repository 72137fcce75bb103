Imports System.Web
Imports System.Web.Services
Imports System.ServiceModel.Activation
Imports System.Security.Cryptography
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Web.Script.Serialization


Partial Public Class SmartService
    Implements ISmartService


#Region "Variables"

#End Region

    ''' <summary>
    ''' Returns folio data for a decoded fund and PAN from FN_CheckFoliobyPAN as JSON. Every method
    ''' in this file logs the request, validates the caller, calls one data-layer function,
    ''' serializes its DataSet and logs the outcome before returning. Failures also go to WriteLog,
    ''' and an exception becomes a Code0115 error that is still returned if logging it fails.
    ''' </summary>
    Public Function CheckFoliobyPAN(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, PAN As String) As String Implements ISmartService.CheckFoliobyPAN
        ' General Variables 
        Dim Allvalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN}
        ' The array literal takes its size from its seven entries, and these names follow it in
        ' the same order, so a new parameter belongs in both at the same position.
        Dim Allparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN"

        ' Everything from here on, including the request log insert itself, falls under the Catch
        ' below.
        Try

            ' methodname and responsestring are set before the REQ insert because the log calls,
            ' WriteLog and the Catch block all read them.
            methodname = "CheckFoliobyPAN"
            responsestring = Preparereqrespstring(methodname, Allvalues, Allparam)

            'Insert Input to Table
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' An empty prepared string skips every branch, and the function ends without a Return,
            ' so the caller receives Nothing.
            If responsestring <> "" Then
                ' dschkval is local, while encDataset, dsreq and respDataset are declared outside
                ' this method and are overwritten by each call.
                Dim dschkval As DataSet = Checkvalidadmin_imei(Allvalues, Allparam)
                ' The validator must report Error_Code "500" and Error_Message "Sucess" exactly.
                ' And evaluates both comparisons, and a missing table or row throws into the
                ' Catch.
                If dschkval.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkval.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Fund and PAN are decoded before the lookup. The validation above saw only
                    ' their raw forms.
                    encDataset = obj.FN_CheckFoliobyPAN(obj1.Decode(Fund), obj1.Decode(PAN))

                    ' The status row is read only when the data layer returns two or more tables.
                    ' Otherwise the whole result is treated as a failure.
                    If encDataset.Tables.Count > 1 Then


                        ' Error_Code "0" in the first row of the first table is the data layer's
                        ' success. The ElseIf covers every other value, so one of the two branches
                        ' always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))


                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            ' The success path records only the RES row with flag "Y" and does not
                            ' call WriteLog.
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' WriteLog receives the KMR_Slno of the RES row just written, not that
                            ' of the request row, together with the response, the time, the method
                            ' name and the request string.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response

                        End If


                    Else

                        ' The table count alone sends this result down the failure path, without
                        ' looking at any error code.
                        serialize = New JavaScriptSerializer
                        response = serialize.Serialize(ToDictionary(encDataset))

                        'Insert Output from Table
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The validator's rejection is serialized as the response, and no data-layer
                    ' call is made.
                    response = serialize.Serialize(ToDictionary(dschkval))

                    'Insert Output from Table
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                    Return response

                End If

            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' The exception message is wrapped in a Code0115 error and serialized like any other
            ' DataSet response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' Insert Output from Table
            Try
                ' If dsreq was never filled for this call, reading its first row throws. The empty
                ' Catch below absorbs that so the error JSON is still returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try

    End Function
    ''' <summary>
    ''' Calls FN_addnominee with the decoded fund, PAN and CustomFund and returns its DataSet as
    ''' JSON, wrapped in the same validation and request and result logging as CheckFoliobyPAN.
    ''' </summary>
    Public Function Addnominee(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, PAN As String, CustomFund As String) As String Implements ISmartService.Addnominee
        ' General Variables 
        Dim Allvalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, CustomFund}
        ' Eight names for the eight entries of Allvalues, in matching order.
        Dim Allparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, CustomFund"

        Try

            methodname = "Addnominee"
            ' The prepared string is both the REQ log payload and the request text that WriteLog
            ' receives on failure.
            responsestring = Preparereqrespstring(methodname, Allvalues, Allparam)

            'Insert Input to Table

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When this string is empty the method returns Nothing, because no branch below runs.
            If responsestring <> "" Then

                Dim dschkval As DataSet = Checkvalidadmin_imei(Allvalues, Allparam)
                ' A validator reply other than "500" with "Sucess" skips FN_addnominee and returns
                ' the validator's own DataSet.
                If dschkval.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkval.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Calling datalayer Function

                    encDataset = obj.FN_addnominee(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(CustomFund))

                    ' A result with fewer than two tables goes straight to the failure branch.
                    If encDataset.Tables.Count > 1 Then

                        ' Any Error_Code other than "0" takes the ElseIf branch, so the inner If
                        ' always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))


                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            ' Success is logged with "Y" only, with no WriteLog call.
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' Failure details go to WriteLog, keyed by the KMR_Slno of the new RES
                            ' row.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response

                        End If


                    Else

                        serialize = New JavaScriptSerializer
                        ' The data layer's DataSet is returned even on this failure path, so the
                        ' caller sees whatever single table it produced.
                        response = serialize.Serialize(ToDictionary(encDataset))

                        'Insert Output from Table
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The validator's DataSet carries the rejection code and message back to the
                    ' caller.
                    response = serialize.Serialize(ToDictionary(dschkval))

                    'Insert Output from Table
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                    Return response

                End If

            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Exceptions from any step become Code0115 JSON carrying the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' Insert Output from Table
            Try
                ' The request row may be missing when the exception came from the REQ insert. The
                ' surrounding Try keeps that from escaping.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try

    End Function
    ''' <summary>
    ''' Checks a decoded PAN against a decoded fund and account number through fn_pancheckKotm and
    ''' returns the result as JSON, with the usual validation and logging.
    ''' </summary>
    Public Function CheckPANKotm(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, Fund As String, PAN As String, acno As String) As String Implements ISmartService.CheckPANKotm
        ' General Variables 
        Dim Allvalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, acno}
        ' Names match Allvalues position for position, with acno last.
        Dim Allparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, Fund, PAN, acno"

        Try

            methodname = "CheckPANKotm"
            ' A non-empty result here is what allows validation and the lookup to run.
            responsestring = Preparereqrespstring(methodname, Allvalues, Allparam)

            'Insert Input to Table

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' An empty request string skips every branch, and the method returns Nothing.
            If responsestring <> "" Then

                Dim dschkval As DataSet = Checkvalidadmin_imei(Allvalues, Allparam)
                ' Only the pair "500" and "Sucess" lets the PAN check run. Any other reply is
                ' returned as the response.
                If dschkval.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkval.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Calling datalayer Function

                    encDataset = obj.fn_pancheckKotm(obj1.Decode(Fund), obj1.Decode(PAN), obj1.Decode(acno))

                    ' The status is read only from results with at least two tables.
                    If encDataset.Tables.Count > 1 Then


                        ' Error_Code "0" marks success. Every other value takes the ElseIf branch.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))


                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            ' This is the only branch that logs with "Y", and it skips WriteLog.
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' The failure entry and the WriteLog record share the new RES row's
                            ' KMR_Slno.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response

                        End If

                    Else

                        serialize = New JavaScriptSerializer
                        ' A single-table result is serialized and reported as a failure without
                        ' checking any code.
                        response = serialize.Serialize(ToDictionary(encDataset))

                        'Insert Output from Table
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The caller receives the validator's rejection in place of any PAN data.
                    response = serialize.Serialize(ToDictionary(dschkval))

                    'Insert Output from Table
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                    Return response

                End If

            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' The exception message travels back inside the Code0115 response.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' Insert Output from Table
            Try
                ' Logging the exception may itself fail when dsreq holds no row for this call. The
                ' inner Catch ignores that failure.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try

    End Function
    ''' <summary>
    ''' Fetches primary PAN data for a decoded PAN through GetPrimaryPanData and returns it as JSON,
    ''' after the same validation and logging as the other methods here.
    ''' </summary>
    Public Function GetPrimaryPan(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, opt As String, fund As String, pan As String) As String Implements ISmartService.GetPrimaryPan
        ' General Variables 
        Dim Allvalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, opt, fund, pan}
        ' Here opt comes before fund and pan, and the order of names matches Allvalues.
        Dim Allparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, opt, fund, pan"

        Try

            methodname = "GetPrimaryPan"
            ' methodname and responsestring must be set first, since every later log call reads
            ' them.
            responsestring = Preparereqrespstring(methodname, Allvalues, Allparam)

            'Insert Input to Table

            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' When the prepared string is empty, no reply is built, and the method returns
            ' Nothing.
            If responsestring <> "" Then

                Dim dschkval As DataSet = Checkvalidadmin_imei(Allvalues, Allparam)
                ' A rejected caller gets the validator's DataSet, and the PAN lookup is skipped.
                If dschkval.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkval.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Calling datalayer Function

                    encDataset = obj.GetPrimaryPanData(obj1.Decode(pan))

                    ' Only the decoded pan reaches the data layer. opt and fund are validated and
                    ' logged but not passed on.
                    If encDataset.Tables.Count > 1 Then

                        ' A first-row Error_Code of "0" is the data layer's success. Any other
                        ' value falls to the ElseIf.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then


                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            ' Success returns after a "Y" RES entry, with no WriteLog call.
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' WriteLog keeps the failure response and the request string under the
                            ' RES row's KMR_Slno.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response

                        End If

                    Else

                        serialize = New JavaScriptSerializer
                        ' With fewer than two tables, the result is returned as is and logged as a
                        ' failure.
                        response = serialize.Serialize(ToDictionary(encDataset))

                        'Insert Output from Table
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' The validator's own code and message become the reply.
                    response = serialize.Serialize(ToDictionary(dschkval))

                    'Insert Output from Table
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                    Return response

                End If

            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' The exception message is reported to the caller as Code0115 JSON.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' Insert Output from Table
            Try
                ' A failure while logging the exception is swallowed, so the error response is
                ' returned either way.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try

    End Function
    ''' <summary>
    ''' Stores a token for a decoded user id through GettokenUpdate and returns the data layer's
    ''' DataSet as JSON, using the same validation and logging sequence as the other methods.
    ''' </summary>
    Public Function TokenUpdate(Adminusername As String, Adminpassword As String, IMEI As String, OS As String, APKVer As String, fund As String, userid As String, token As String) As String Implements ISmartService.TokenUpdate
        ' General Variables 
        Dim Allvalues() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, fund, userid, token}
        ' The eight names follow Allvalues in order, ending with userid and token.
        Dim Allparam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer, fund, userid, token"

        Try

            methodname = "TokenUpdate"
            ' This string goes into the REQ log below and into any later WriteLog call.
            responsestring = Preparereqrespstring(methodname, Allvalues, Allparam)

            'Insert Input to Table
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")

            ' An empty prepared string skips every branch, and the caller receives Nothing.
            If responsestring <> "" Then

                Dim dschkval As DataSet = Checkvalidadmin_imei(Allvalues, Allparam)
                ' The token is stored only after the validator returns "500" with "Sucess".
                If dschkval.Tables(0).Rows(0)("Error_Code").ToString() = "500" And dschkval.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then

                    ' Only the decoded userid and token go to the data layer. fund is validated
                    ' and logged but not passed on.
                    encDataset = obj.GettokenUpdate(obj1.Decode(userid), obj1.Decode(token))

                    ' The update's status row is checked only when at least two tables come back.
                    If encDataset.Tables.Count > 1 Then


                        ' "0" is the success code. Every other value is handled by the ElseIf, so
                        ' the inner If always returns.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "Y")

                            ' A successful update is logged with "Y" and returned without
                            ' WriteLog.
                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then

                            serialize = New JavaScriptSerializer
                            response = serialize.Serialize(ToDictionary(encDataset))

                            'Insert Output from Table
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                            ' Failed updates are written to WriteLog under the KMR_Slno of the new
                            ' RES row.
                            WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                            Return response

                        End If

                    Else

                        serialize = New JavaScriptSerializer
                        ' A result with a single table is reported as a failure without its code
                        ' being read.
                        response = serialize.Serialize(ToDictionary(encDataset))

                        'Insert Output from Table
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                        Return response

                    End If

                Else

                    serialize = New JavaScriptSerializer
                    ' A rejected caller receives the validator's DataSet, and GettokenUpdate is
                    ' never called.
                    response = serialize.Serialize(ToDictionary(dschkval))

                    'Insert Output from Table
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                    WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)

                    Return response

                End If

            End If

        Catch ex As Exception
            serialize = New JavaScriptSerializer
            ' Any exception, including one from the REQ insert, is turned into Code0115 JSON.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))

            ' Insert Output from Table
            Try
                ' When dsreq has no row for this call, the read throws, and the inner Catch drops
                ' that exception so the response below is still returned.
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString(), "RES", "N")

                WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString(), response, DateTime.Now.ToString(), methodname, responsestring)
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            Return response
        End Try

    End Function

End Class
